' Runs one EAM capture through to a stored test for an SCM asset section. It reads section, scale
' factor and channel settings from the configuration DataSet and, in diagnostic mode, raw sample
' counts from a CSV file, then fills one ActiveTestData object. FillATDBasedOnTest and the
' template fetch run before the per-test branch, because every branch writes into
' pdata.com.m_TestDataTemplate. Each branch sets raw data, optionally dumps a CSV, adjusts and
' calculates, calls SetDefaultValues, adds a channel setup row, stamps the test event with agent
' and serial data, and then saves. The function returns the filled pdata on success, or a string
' with the exception text when anything throws.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

Imports C1.Win.C1Chart
Imports Emax.belmemex.config.Controls
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.util.ATD
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports belmemex.emax.passportLibrary
Imports belmemex.util

Partial Public Class EmaxCalculations
    Implements ICloneable

    ''' <summary>
    ''' Returns Object so it can hand back either the ActiveTestData on success or an error string;
    ''' callers must check the runtime type. A non-empty diagnostic_file_location switches on
    ''' diagnostic mode, and create_csv_file asks the branches to dump their raw data through
    ''' createDiagnosticModeCSV. pdo_obj and ui_obj are late-bound, so a missing member on either
    ''' surfaces only at run time and ends in the outer Catch.
    ''' </summary>
    Public Function ProcessEAMCaptureATD_Diagnostic(ByVal emax_test_type As Short,
                                                    ByVal num_samples As Integer,
                                                    ByVal samp_freq As Single,
                                                    ByVal samp_freq_factor As Single,
                                                    ByVal asset_org_site As String,
                                                    ByVal asset_uuid As String,
                                                    ByVal pdo_obj As Object,
                                                    ByVal cost_analysis_obj As Object,
                                                    ByVal charting_obj As Object,
                                                    ByVal scm_config_dataset As DataSet,
                                                    ByVal sections_summary_dataset As DataSet,
                                                    ByVal ui_obj As Object,
                                                    Optional ByVal diagnostic_file_location As String = "", Optional ByVal create_csv_file As Boolean = False) As Object
        ' Every failure below, including null rows from FirstOrDefault lookups and missing tables,
        ' falls through to the Catch at the end and becomes the returned error string rather than
        ' an exception.
        Try
            ' Diagnostic mode is on only when a file path was passed; it is turned off again below
            ' if that file does not exist.
            Dim run_in_diagnostic_mode As Boolean = False
            If diagnostic_file_location <> "" Then
                run_in_diagnostic_mode = True
            End If

            Dim calc_obj As EmaxCalculations = New EmaxCalculations

            Dim test_event_channel_test_setup_data_value As String = ""
            ' channel_labels_indexed is filled by buildMappingDictionaries together with
            ' scale_factor_mapping.
            Dim channel_labels As New Dictionary(Of String, String)
            Dim channel_labels_indexed As New Dictionary(Of String, String)

            ' Keyed by channel names such as "V1" or "C1"; only these keys are read back below, to
            ' set the default voltage and current scale factors.
            Dim scale_factor_mapping As New Dictionary(Of String, Double)
            Dim test_section As Integer
            Dim belmemex_asset_section_id As Integer

            Dim belmemex_asset_section_name As String = ""
            Dim belmemex_class_name As String = ""

            Dim channel_belmemex_channel_items_table As System.Data.DataTable
            Dim channel_belmemex_channel_num_data As System.Data.DataTable
            Dim ts_channel_num_data_by_channel_table As System.Data.DataTable
            Dim channel_sections_summary As System.Data.DataTable

            ' Everything in this block depends on the configuration DataSet;
            ' sections_summary_dataset is read inside it as well.
            If Not scm_config_dataset Is Nothing Then
                channel_belmemex_channel_items_table = scm_config_dataset.Tables("q_belmemex_channel_items")
                channel_belmemex_channel_num_data = scm_config_dataset.Tables("q_belmemex_channel_num_data")
                channel_sections_summary = sections_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id")

                ' Only the first row of the "capture" table is read, so that table must hold at
                ' least one row.
                test_section = scm_config_dataset.Tables("capture").Rows(0).Item("test_section")
                ts_channel_num_data_by_channel_table = scm_config_dataset.Tables("q_belmemex_ts_channel_num_data_by_channel")

                ' Picks the section summary row whose section name matches test_section. If no row
                ' matches, FirstOrDefault yields Nothing, the next line throws, and the outer
                ' Catch returns the error string.
                Dim current_channel_sections_summary_row As System.Data.DataRow = (From row In channel_sections_summary.Rows
                                                                                   Where CType(row.Item("belmemex_as_sect_name"), String) = test_section).FirstOrDefault()
                belmemex_asset_section_id = current_channel_sections_summary_row.Item("belmemex_as_sect_id")
                belmemex_asset_section_name = current_channel_sections_summary_row.Item("belmemex_as_sect_name")
                belmemex_class_name = current_channel_sections_summary_row.Item("belmemex_class_name")

                ' Fills scale_factor_mapping and channel_labels_indexed for the chosen section; it
                ' must run after the section id is known because it takes
                ' belmemex_asset_section_id.
                buildMappingDictionaries(scm_config_dataset, channel_belmemex_channel_items_table, belmemex_asset_section_id, scale_factor_mapping, channel_labels_indexed)

            End If

            ' Stays Nothing unless a diagnostic file is read; every branch below hands this array
            ' to the calculation objects as their raw data.
            Dim inRushLines() As Integer = Nothing

            ' These two flags record which header the diagnostic file had for the inrush tests;
            ' the inrush branch later uses them to set CaptureType.
            Dim isV1V2V3C1C2C3 As Boolean = False
            Dim isC1C2C3 As Boolean = False

            ' Reading the diagnostic file is wrapped on its own, so a bad file does not reach the
            ' outer handler; inRushLines then keeps whatever state it had when the exception
            ' occurred.
            Try
                Dim list_inRushLines As List(Of Integer) = New List(Of Integer)()

                If run_in_diagnostic_mode = True Then
                    If diagnostic_file_location <> "" AndAlso File.Exists(diagnostic_file_location) Then
                        ' TextFieldParser is disposed by Using once the rows are read; the
                        ' conversion into the array happens after End Using.
                        Using parser As New FileIO.TextFieldParser(diagnostic_file_location)
                        parser.Delimiters = New String() {","}
                        parser.TextFieldType = FileIO.FieldType.Delimited
                        ' The first line is taken as a header with ReadLine, so it is never added
                        ' as data; its text decides the layout for test types 15, 12, 22 and 24.
                        Dim sline As String = parser.ReadLine()
                        ' Each row is flattened into list_inRushLines in column order, so the
                        ' result is one interleaved array. For example, rows "1,2,3,4,5,6" and
                        ' "7,8,9,10,11,12" give 1 through 12 in that order.
                        Select Case emax_test_type
                            ' Power test types take six integer columns per row, which the power
                            ' branch later splits back into six series by stepping through the
                            ' array in sixes.
                            Case 13, 19, 21
                                While Not parser.EndOfData
                                    Dim cnt As Integer = 0
                                    Dim currentRow As [String]() = parser.ReadFields()
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(1)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(2)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(3)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(4)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(5)))
                                    cnt += 1
                                End While

                            ' Eccentricity and rotor evaluation types take the first three columns
                            ' of each row, three values per sample.
                            Case 11, 14
                                While Not parser.EndOfData
                                    Dim cnt As Integer = 0
                                    Dim currentRow As [String]() = parser.ReadFields()
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(1)))
                                    list_inRushLines.Add(System.Convert.ToInt32(currentRow(2)))
                                    cnt += 1
                                End While
                            ' For type 15, a "C1,C2,C3" header makes the inner loop read three
                            ' columns per row until the end; any other header reads only the first
                            ' column of each row.
                            Case 15
                                While Not parser.EndOfData
                                    If sline = "C1,C2,C3" Then
                                        While Not parser.EndOfData
                                            Dim cnt1 As Integer = 0
                                            Dim currentRow As [String]() = parser.ReadFields()
                                            list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))  ' c1
                                            list_inRushLines.Add(System.Convert.ToInt32(currentRow(1)))  ' c2
                                            list_inRushLines.Add(System.Convert.ToInt32(currentRow(2)))  ' c3
                                            cnt1 += 1
                                        End While
                                    Else
                                        Dim cnt2 As Integer = 0
                                        Dim currentRow As [String]() = parser.ReadFields()
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))
                                        cnt2 += 1
                                    End If
                                End While
                                Exit Select
                            ' For the inrush types the header selects the layout: six interleaved
                            ' voltage and current columns, or one current column per row. With any
                            ' other header no rows are read and the array ends up empty.
                            Case 12, 22, 24
                                If sline = "V1,C1,V2,C2,V3,C3" Then
                                    isV1V2V3C1C2C3 = True
                                    isC1C2C3 = False
                                    While Not parser.EndOfData
                                        Dim cnt1 As Integer = 0
                                        Dim currentRow As [String]() = parser.ReadFields()
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))  ' v1
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(1)))  ' c1
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(2)))  ' v2
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(3)))  ' c2
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(4)))  ' v3
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(5)))  ' c3
                                        cnt1 += 1
                                    End While
                                ElseIf sline = "C1,C2,C3" Then
                                    ' With the current-only header only column 0 is kept, one
                                    ' value per row, even though the header names three channels.
                                    isC1C2C3 = True
                                    isV1V2V3C1C2C3 = False
                                    While Not parser.EndOfData
                                        Dim cnt1 As Integer = 0
                                        Dim currentRow As [String]() = parser.ReadFields()
                                        list_inRushLines.Add(System.Convert.ToInt32(currentRow(0)))  ' c1
                                        cnt1 += 1
                                    End While
                                End If
                        End Select
                        End Using
                        ' Copies the list into a zero-based array sized to its count; for an empty
                        ' list the upper bound is -1, which gives an empty array.
                        ReDim inRushLines(0 To (list_inRushLines.Count - 1))
                        For i As Integer = 0 To list_inRushLines.Count - 1
                            inRushLines(i) = list_inRushLines.Item(i)
                        Next
                    Else
                        ' A path that does not exist drops back to non-diagnostic mode, and
                        ' inRushLines stays Nothing.
                        run_in_diagnostic_mode = False
                    End If
                End If
            Catch ex As Exception

            End Try

            ' cs is shared by every calculation object created below; the inrush branch also sets
            ' its Location before calculating.
            Dim cs As ReferenceObjects = New ReferenceObjects()
            ' pdata collects all inputs and results for this run; its com part holds the values
            ' common to every test type, and the demod, eccen, inrush, RotEval and power parts
            ' hold per-test data.
            Dim pdata As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData

            ' CodeBase is a file URI, converted to a local path through Uri.LocalPath.
            pdata.assemblyLocation = System.IO.Path.Combine(New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)).LocalPath)

            ' The test type id set here later selects the test template and the test event query.
            pdata.com.m_TestTypeId = emax_test_type
            ' Scale factors are copied only when buildMappingDictionaries produced a "V1" entry;
            ' the "V2" and "V3" lookups then assume those keys exist too, or a
            ' KeyNotFoundException reaches the outer Catch.
            If scale_factor_mapping.ContainsKey("V1") Then
                pdata.com.defVSFactorA = scale_factor_mapping("V1")
                pdata.com.defVSFactorB = scale_factor_mapping("V2")
                pdata.com.defVSFactorC = scale_factor_mapping("V3")
            End If
            If scale_factor_mapping.ContainsKey("C1") Then
                pdata.com.defCSFactorA = scale_factor_mapping("C1")
                pdata.com.defCSFactorB = scale_factor_mapping("C2")
                pdata.com.defCSFactorC = scale_factor_mapping("C3")
            End If

            pdata.com.defProbeSetting = 20

            ' Type 22 gets its raw counts widened into a Double array; every other type keeps the
            ' Integer array as read.
            If emax_test_type = 22 Then
                Dim inrush_RawData(0 To inRushLines.Length - 1) As Double
                For i As Integer = 0 To inRushLines.Length - 1
                    inrush_RawData(i) = inRushLines(i)
                Next
                pdata.com.defRawData = inrush_RawData
            Else
                pdata.com.defRawData = inRushLines
            End If

            ' Mode is scm for the setup and adjustment steps; the inrush branch switches it to
            ' Raw_Data before calculating.
            pdata.com.m_Mode = ZenroLin.belmemex.emax.Mode.scm
            pdata.com.m_AssetTypeID = "1"

            pdata.com.m_AssetOrgSite = asset_org_site
            pdata.com.m_AssetUUID = asset_uuid

            ' The test time is the current UTC time turned into the project's standard date-time
            ' string, and it is also passed on to the power data fill below.
            pdata.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTimeStandardFormat(DateTime.Now.ToUniversalTime().ToString())
            pdata.com.m_BelmemexAssetSectionId = belmemex_asset_section_id
            ' The section name is stored in lower case and the class name in upper case, as taken
            ' from the section summary row found above.
            pdata.com.m_BelmemexAssetSectionName = belmemex_asset_section_name.ToLower()
            pdata.com.m_BelmemexTechClassName = belmemex_class_name.ToUpper
            pdata.com.m_BelmemexTechClassId = 2
            pdata.com.m_testLocItemID = 1
            pdata.com.m_isBaseline = 0
            pdata.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.original_user_data

            ' The asset summary comes from the data object using the site and UUID just set on
            ' pdata.com, so those two assignments must come first.
            pdata.com.m_AssetSummary = pdo_obj.getBelmeMexAssetSummaryList(pdata.com.m_AssetOrgSite, pdata.com.m_AssetUUID)

            pdata.com.isAutoTest = True

            pdata.com.defCurrentTransScale = 1
            pdata.com.defPotentialTransScale = 1
            ' The data object and UI references are attached to pdata so the calculation and save
            ' classes can reach them.
            pdata.setpdoRef(pdo_obj)
            pdata.setUiRef(ui_obj)

            ' The nameplate table holds Item/Value pairs; the "NpFreq" row gives the carrier
            ' frequency for every branch. A missing row makes npFreq_row Nothing and ends in the
            ' outer Catch.
            Dim nameplate_table As DataTable = scm_config_dataset.Tables("Nameplate")
            Dim npFreq_row As DataRow = (From row In nameplate_table.Rows
                                         Where row("Item") = "NpFreq").FirstOrDefault()

            ' Value is read as text and parsed to an integer, so a value such as "60" becomes 60,
            ' while a non-numeric value throws.
            Dim carrier_freq As Integer = Convert.ToInt32(npFreq_row.Item("Value").ToString())

            Dim phase_config_row As DataRow
            Dim phase_angle_row As DataRow
            Dim missing_current_row As DataRow
            Dim rotation_seq_row As DataRow

            ' Channel numeric settings are looked up by ts_nc_id as a string; each lookup may
            ' return Nothing, which the checks below guard against.
            phase_config_row = (From row In channel_belmemex_channel_num_data.Rows
                                Where row("ts_nc_id") = "8").FirstOrDefault()

            phase_angle_row = (From row In channel_belmemex_channel_num_data.Rows
                               Where row("ts_nc_id") = "12").FirstOrDefault()

            missing_current_row = (From row In channel_belmemex_channel_num_data.Rows
                                   Where row("ts_nc_id") = "21").FirstOrDefault()

            rotation_seq_row = (From row In channel_belmemex_channel_num_data.Rows
                                Where row("ts_nc_id") = "9").FirstOrDefault()


            ' Only settings that exist are copied; a missing row leaves the default already in
            ' pdata.com.
            If Not IsNothing(phase_config_row) Then
                pdata.com.defPhaseConfiguration = Convert.ToInt32(phase_config_row.Item("data_value"))
            End If

            If Not IsNothing(missing_current_row) Then
                pdata.com.defPhaseAngle = Convert.ToInt32(missing_current_row.Item("data_value"))
            End If

            If Not IsNothing(phase_angle_row) Then
                pdata.com.defMissingCurrents = Convert.ToInt32(phase_angle_row.Item("data_value"))
            End If

            ' The rotation sequence is parsed from its data_value with Convert.ToInt32, so a
            ' non-numeric value throws.
            If Not IsNothing(rotation_seq_row) Then
                pdata.com.defPhaseRotationSeq = Convert.ToInt32(rotation_seq_row.Item("data_value"))
            End If

            ' Inrush settings are read only for types 12, 24 and 22, the same set handled by the
            ' inrush branch below.
            If emax_test_type = "12" Or emax_test_type = "24" Or emax_test_type = "22" Then
                ' The capture type row is found through the InRushSc channel enum, compared with
                ' the ts_nc_id column.
                Dim inrush_capture_type_row As DataRow = (From row In ts_channel_num_data_by_channel_table.Rows
                                                          Where row("ts_nc_id") = ChartingSharedMethods.eScmChannels.InRushSc).FirstOrDefault()

                ' A data_value of "6" selects Resistive capture; "1" and any other value both
                ' select Normal.
                If inrush_capture_type_row("data_value") = "6" Then
                    pdata.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Resistive
                ElseIf inrush_capture_type_row("data_value") = "1" Then
                    pdata.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Normal
                Else
                    pdata.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Normal
                End If

                Dim inrush_capture_length_row As DataRow = (From row In ts_channel_num_data_by_channel_table.Rows
                                                            Where row("ts_nc_id") = "5").FirstOrDefault()

                ' An empty capture length falls back to 15; otherwise the text is parsed as a
                ' Short.
                If Not String.IsNullOrEmpty(inrush_capture_length_row("data_value").ToString()) Then
                    pdata.inrush.CaptureLength = Convert.ToInt16(inrush_capture_length_row("data_value").ToString())
                Else
                    pdata.inrush.CaptureLength = 15
                End If

                Dim inrush_start_up_type As DataRow = (From row In ts_channel_num_data_by_channel_table.Rows
                                                       Where row("ts_nc_id") = "2").FirstOrDefault()

                ' Start-up type 2 extends the sample count by the voltage dip length. For example,
                ' a dip length of 3 with samp_freq_factor 1000 adds 3000 samples, so num_samples
                ' 15000 becomes 18000.
                If Convert.ToInt16(inrush_start_up_type("data_value").ToString()) = "2" Then
                    Dim inrush_vdip_len As DataRow = (From row In ts_channel_num_data_by_channel_table.Rows
                                                      Where row("ts_nc_id") = "6").FirstOrDefault()

                    Dim inrush_vdip_length As Integer = Convert.ToInt16(inrush_vdip_len("data_value").ToString())
                    ' Integer times Single gives a Single, which is rounded back to an Integer on
                    ' assignment.
                    Dim compressed_length As Integer = inrush_vdip_length * samp_freq_factor
                    ' num_samples is a ByVal parameter, so the increase stays local to this call.
                    num_samples = num_samples + compressed_length
                    pdata.inrush.SampNum = num_samples
                Else
                    ' For any other start-up type the sample count comes from the capture length
                    ' alone; for example, 15 times a factor of 1000 gives 15000.
                    pdata.inrush.SampNum = pdata.inrush.CaptureLength * samp_freq_factor
                End If
            End If

            ' Fills the ActiveTestData for the test type before the template is fetched and the
            ' per-test branch runs.
            FillATDBasedOnTest(pdata)

            ' The template is the DataSet every branch writes rows into before saving; it is
            ' fetched for this test type, section, asset and site.
            pdata.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(pdata.com.m_TestTypeId, pdata.com.m_BelmemexAssetSectionId, pdata.com.m_AssetUUID, pdata.com.m_AssetOrgSite)

            ' The Short test type is matched against string cases, which VB converts, so "15"
            ' matches a value of 15.
            Select Case emax_test_type
                Case "15"
                    ' The demod branch has its own Try, so a failure inside it does not reach the
                    ' outer Catch and pdata is still returned.
                    Try
                        pdata.com.m_IsTestSaved = False
                        ' Demod works on the raw integer counts read from the diagnostic file.
                        pdata.demod.rawData = inRushLines

                        If create_csv_file = True Then
                            ' The 1 passed with the data matches the single current column used
                            ' for this test type.
                            createDiagnosticModeCSV(pdata.demod.rawData, 1, "DEMOD")
                        End If

                        pdata.demod.SampNum = num_samples
                        pdata.demod.SampFreq = samp_freq
                        pdata.demod.SampFreqFactor = samp_freq_factor
                        pdata.demod.CarrierFreq = carrier_freq

                        ' The Demod object takes pdata by reference, so the rawData swaps below
                        ' change what it calculates on.
                        Dim demod_calc As Demod = New Demod(cs, pdata, "Charting")
                        pdata.com.defRawData = Nothing
                        ' A clone of the raw counts is kept in defRawData so rawData can be
                        ' restored after the adjusted data has been used for the spectrum.
                        pdata.com.defRawData = pdata.demod.rawData.Clone()

                        Dim demod_newCurrentData() As Double
                        ' The adjustment result is read from demod_newCurrentData after the call
                        ' whatever the Boolean returns; the array passed in is a clone so the
                        ' original counts stay intact.
                        If RawDataAdjustment.EAMAdjustDemodCurrentDataSCM(pdata.demod.rawData.Clone(),
                                                               demod_newCurrentData,
                                                               pdata.demod.CurrentScaleFactorA,
                                                               pdata.demod.CurrentScaleFactorA,
                                                               pdata.demod.CurrentScaleFactorA,
                                                               pdata.demod.CurrentTransformer,
                                                               1,
                                                               scm_config_dataset,
                                                               pdata.com.m_BelmemexAssetSectionId,
                                                               emax_test_type,
                                                               1,
                                                               pdata.com.m_Mode
                                      ) Then

                        End If

                        pdata.demod.rawData = Nothing
                        ' The spectrum calculations below run on the adjusted current data, not on
                        ' the raw counts.
                        pdata.demod.rawData = demod_newCurrentData

                        ' runDemodSpectrumCalculations must run before CalcSpectrum, which also
                        ' receives the data object.
                        demod_calc.runDemodSpectrumCalculations(True)
                        demod_calc.CalcSpectrum(False, True, pdo_obj, True)
                        pdata.demod.rawData = Nothing
                        ' Restores the raw counts from the saved clone so the save step stores the
                        ' original data rather than the adjusted values.
                        pdata.demod.rawData = pdata.com.defRawData.Clone()

                        ' Default values are applied after the calculations and before the save
                        ' object is built from pdata.
                        SetDefaultValues(pdata)

                        Dim demod_saveObj As SaveDemodData = New SaveDemodData(pdata)
                        ' Saves the demod results into the test template before the channel setup
                        ' row and the event fields are added.
                        demod_saveObj.Save(True, pdo_obj)

                        ' Entries with a null ordering sequence are removed before new rows are
                        ' added to the template.
                        FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(pdata.com.m_TestDataTemplate)
                        ' The channel setup row stores the whole configuration DataSet as XML in
                        ' data_value, so the test keeps the exact settings used for this run.
                        Dim belmemex_test_event_channel_test_setup_row As DataRow = pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()
                        belmemex_test_event_channel_test_setup_row.Item("asset_uuid") = asset_uuid
                        belmemex_test_event_channel_test_setup_row.Item("belmemex_as_sect_id") = belmemex_asset_section_id
                        belmemex_test_event_channel_test_setup_row.Item("data_value") = scm_config_dataset.GetXml().ToString()
                        belmemex_test_event_channel_test_setup_row.Item("gmt_last_updated") = DateTime.Now
                        belmemex_test_event_channel_test_setup_row.Item("test_type_id") = emax_test_type
                        ' The audit columns are copied from the first channel item row, so that
                        ' table must have at least one row.
                        belmemex_test_event_channel_test_setup_row.Item("last_upd_db_site") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_site")
                        belmemex_test_event_channel_test_setup_row.Item("last_upd_db_id") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_id")
                        belmemex_test_event_channel_test_setup_row.Item("rstat_type_code") = channel_belmemex_channel_items_table.Rows(0)("rstat_type_code")
                        belmemex_test_event_channel_test_setup_row.Item("lc_isPending") = channel_belmemex_channel_items_table.Rows(0)("lc_isPending")


                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(belmemex_test_event_channel_test_setup_row)

                        ' Fills the GMT event data in the template from pdata.com, including the
                        ' test time set earlier.
                        TestDataFiller.FillGMTEvent(pdata.com.m_TestDataTemplate, pdata.com)

                        ' The EAM for the active UI segment is looked up; when none is found the
                        ' event is not stamped and no test is created.
                        Dim selectedEAM As DataSet = pdo_obj.getEAMOnEACList(ui_obj.activeSelection.segment.eamUUID.ToString())
                        If Not selectedEAM Is Nothing Then
                            Dim selectedEAC As DataSet
                            ' The EAC agent is found through the eac_UUID of the first EAM row,
                            ' and its agent UUID is parsed into a Guid for the event row.
                            selectedEAC = pdo_obj.getEACAgent(selectedEAM.Tables(0).Rows(0).Item("eac_UUID").ToString())
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("org_agent_site") = ui_obj.activeSelection.Agent.agent_org_site
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("agent_uuid") = ui_obj.activeSelection.Agent.agent_uuid
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("serial_number") = selectedEAM.Tables(0).Rows(0).Item("eam_serial").ToString()
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("eac_agent_uuid") = Guid.Parse(selectedEAC.Tables(0).Rows(0).Item("agent_uuid").ToString())
                            ' Every branch writes measurement_source "3" and lc_test_status 1 into
                            ' the single test event row before storing it.
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("measurement_source") = "3"
                            pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("lc_test_status") = 1
                            ' createTest stores the template under the site of the selected agent;
                            ' the empty arguments take their defaults.
                            pdo_obj.createTest(pdata.com.m_TestDataTemplate,,, False,,, ui_obj.activeSelection.Agent.agent_org_site)
                        End If

                    Catch ex As Exception

                    End Try

                ' The eccentricity branch has no Try of its own, so any failure here ends in the
                ' outer Catch and returns the error string.
                Case "11"

                    ' Eccentricity uses three interleaved current values per sample, as read from
                    ' the diagnostic file.
                    pdata.eccen.rawData = inRushLines
                    pdata.eccen.SampNum = num_samples
                    pdata.eccen.SampFreq = samp_freq
                    pdata.eccen.CarrierFreq = carrier_freq

                    If create_csv_file = True Then
                        createDiagnosticModeCSV(pdata.eccen.rawData, 3, "ECCEN")
                    End If

                    Dim eccen_calc As New Eccen(cs, pdata)


                    pdata.com.defRawData = Nothing
                    ' The raw counts are cloned into defRawData before CalcSpectrum and copied
                    ' back afterwards, so what is saved matches the input read.
                    pdata.com.defRawData = pdata.eccen.rawData.Clone()

                    ' The configuration DataSet is passed to CalcSpectrum along with the flags
                    ' that control this run.
                    eccen_calc.CalcSpectrum(False, False, True, True, scm_config_dataset)
                    pdata.eccen.rawData = Nothing
                    pdata.eccen.rawData = pdata.com.defRawData.Clone()
                    SetDefaultValues(pdata)

                    Dim eccen_saveObj As SaveEccentricityData = New SaveEccentricityData(pdata)
                    ' Results are saved into the template before the channel setup row and the
                    ' event fields are added.
                    eccen_saveObj.Save(True, pdo_obj)

                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(pdata.com.m_TestDataTemplate)
                    Dim belmemex_test_event_channel_test_setup_row As DataRow = pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()
                    belmemex_test_event_channel_test_setup_row.Item("asset_uuid") = asset_uuid
                    belmemex_test_event_channel_test_setup_row.Item("belmemex_as_sect_id") = belmemex_asset_section_id
                    belmemex_test_event_channel_test_setup_row.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    belmemex_test_event_channel_test_setup_row.Item("gmt_last_updated") = DateTime.Now
                    belmemex_test_event_channel_test_setup_row.Item("test_type_id") = emax_test_type
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_site") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_site")
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_id") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_id")
                    belmemex_test_event_channel_test_setup_row.Item("rstat_type_code") = channel_belmemex_channel_items_table.Rows(0)("rstat_type_code")
                    belmemex_test_event_channel_test_setup_row.Item("lc_isPending") = channel_belmemex_channel_items_table.Rows(0)("lc_isPending")


                    pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(belmemex_test_event_channel_test_setup_row)

                    TestDataFiller.FillGMTEvent(pdata.com.m_TestDataTemplate, pdata.com)

                    Dim selectedEAM As DataSet = pdo_obj.getEAMOnEACList(ui_obj.activeSelection.segment.eamUUID.ToString())
                    If Not selectedEAM Is Nothing Then
                        Dim selectedEAC As DataSet
                        selectedEAC = pdo_obj.getEACAgent(selectedEAM.Tables(0).Rows(0).Item("eac_UUID").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("org_agent_site") = ui_obj.activeSelection.Agent.agent_org_site
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("agent_uuid") = ui_obj.activeSelection.Agent.agent_uuid
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("serial_number") = selectedEAM.Tables(0).Rows(0).Item("eam_serial").ToString()
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("eac_agent_uuid") = Guid.Parse(selectedEAC.Tables(0).Rows(0).Item("agent_uuid").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("measurement_source") = "3"
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("lc_test_status") = 1
                        pdo_obj.createTest(pdata.com.m_TestDataTemplate,,, False,,, ui_obj.activeSelection.Agent.agent_org_site)
                    End If


                ' The inrush branch fixes the transformer ratios, phase settings and offsets below
                ' instead of using the values read from the channel settings.
                Case "12", "24", "22"

                    pdata.inrush.RawData = inRushLines

                    ' The scale factors come from pdata.com, which holds the values from
                    ' scale_factor_mapping when those keys existed.
                    pdata.inrush.VoltageScaleFactorA = pdata.com.defVSFactorA
                    pdata.inrush.VoltageScaleFactorB = pdata.com.defVSFactorB
                    pdata.inrush.VoltageScaleFactorC = pdata.com.defVSFactorC

                    pdata.inrush.CurrentScaleFactorA = pdata.com.defCSFactorA
                    pdata.inrush.CurrentScaleFactorB = pdata.com.defCSFactorB
                    pdata.inrush.CurrentScaleFactorC = pdata.com.defCSFactorC

                    pdata.inrush.SampFreq = samp_freq

                    pdata.inrush.PotentialTransformer = 1
                    pdata.inrush.CurrentTransformer = 1

                    pdata.inrush.PhaseAngle = 1
                    pdata.inrush.PhaseConfiguration = 1
                    pdata.inrush.MissingCurrents = 0

                    pdata.inrush.Current_OffSet = 0
                    pdata.inrush.Voltage_OffSet = 0

                    pdata.inrush.SampFreqFactor = samp_freq_factor
                    pdata.inrush.CarrierFreq = carrier_freq

                    ' A recognised diagnostic header sets CaptureType here, after the value from
                    ' the configuration row, so the file layout wins; with neither flag set the
                    ' configured value stays.
                    If isC1C2C3 = False AndAlso isV1V2V3C1C2C3 = True Then pdata.inrush.CaptureType = 1
                    If isV1V2V3C1C2C3 = False AndAlso isC1C2C3 = True Then pdata.inrush.CaptureType = 0

                    ' Inrush calculations run in Raw_Data mode, while the other branches keep the
                    ' scm mode.
                    pdata.com.m_Mode = ZenroLin.belmemex.emax.Mode.Raw_Data


                    If create_csv_file = True Then
                        ' Six values per sample match the V1,C1,V2,C2,V3,C3 layout; the dump is
                        ' made before calculation, as its name says.
                        createDiagnosticModeCSV(pdata.inrush.RawData, 6, "INRUSH-precalc")

                    End If

                    Dim inrush_calc As New calculations.InRush(cs, pdata)
                    ' The shared reference object gets the directory of the running assembly,
                    ' worked out the same way as pdata.assemblyLocation.
                    cs.Location = System.IO.Path.Combine(New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)).LocalPath)
                    inrush_calc.CalcSpectrum(False, 1, True, scm_config_dataset, True)

                    SetDefaultValues(pdata)
                    ' The start-up estimate runs after SetDefaultValues and reads from pdata.
                    inrush_calc.calcEstimateStartUp(pdata)

                    ' The save object is built here, but Save is called only after the test event
                    ' row has been stamped, so the saved template carries the agent data.
                    Dim inrush_saveObj As SaveInRushData = New SaveInRushData(pdata)

                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(pdata.com.m_TestDataTemplate)

                    Dim belmemex_test_event_channel_test_setup_row As DataRow = pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()
                    belmemex_test_event_channel_test_setup_row.Item("asset_uuid") = asset_uuid
                    belmemex_test_event_channel_test_setup_row.Item("belmemex_as_sect_id") = belmemex_asset_section_id
                    belmemex_test_event_channel_test_setup_row.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    belmemex_test_event_channel_test_setup_row.Item("gmt_last_updated") = DateTime.Now
                    belmemex_test_event_channel_test_setup_row.Item("test_type_id") = emax_test_type
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_site") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_site")
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_id") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_id")
                    belmemex_test_event_channel_test_setup_row.Item("rstat_type_code") = channel_belmemex_channel_items_table.Rows(0)("rstat_type_code")
                    belmemex_test_event_channel_test_setup_row.Item("lc_isPending") = channel_belmemex_channel_items_table.Rows(0)("lc_isPending")


                    pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(belmemex_test_event_channel_test_setup_row)

                    TestDataFiller.FillGMTEvent(pdata.com.m_TestDataTemplate, pdata.com)

                    Dim selectedEAM As DataSet = pdo_obj.getEAMOnEACList(ui_obj.activeSelection.segment.eamUUID.ToString())
                    If Not selectedEAM Is Nothing Then
                        Dim selectedEAC As DataSet
                        selectedEAC = pdo_obj.getEACAgent(selectedEAM.Tables(0).Rows(0).Item("eac_UUID").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("org_agent_site") = ui_obj.activeSelection.Agent.agent_org_site
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("agent_uuid") = ui_obj.activeSelection.Agent.agent_uuid
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("serial_number") = selectedEAM.Tables(0).Rows(0).Item("eam_serial").ToString()
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("eac_agent_uuid") = Guid.Parse(selectedEAC.Tables(0).Rows(0).Item("agent_uuid").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("measurement_source") = "3"
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("lc_test_status") = 1
                        ' Both paths call Save; when no EAM is found the template is saved without
                        ' the agent and serial fields.
                        inrush_saveObj.Save(True, pdo_obj)
                    Else
                        inrush_saveObj.Save(True, pdo_obj)
                    End If

                ' The rotor evaluation branch has no Try of its own; a failure ends in the outer
                ' Catch.
                Case "14"

                    pdata.RotEval.rawData = Nothing
                    pdata.RotEval.rawData = inRushLines

                    ' The current offset of 2 is passed to the current adjustment below.
                    pdata.RotEval.Current_OffSet = 2

                    pdata.RotEval.SampNum = num_samples
                    pdata.RotEval.SampFreq = samp_freq
                    pdata.RotEval.CarrierFreq = carrier_freq

                    If create_csv_file = True Then
                        createDiagnosticModeCSV(pdata.RotEval.rawData, 3, "RotorEval")
                    End If

                    ' Calc RotEval
                    pdata.com.defRawData = Nothing
                    ' The raw counts are cloned before adjustment so they can be restored after
                    ' CalculateRotEval.
                    pdata.com.defRawData = pdata.RotEval.rawData.Clone()

                    ' The adjusted data goes to pdata.RotEval.m_AdjustedRawData; the calculation
                    ' and save run only when the adjustment reports success.
                    Dim isSuccess As Boolean = RawDataAdjustment.EAMAdjustCurrentDataSCM(pdata.RotEval.rawData.Clone(),
                                                              pdata.RotEval.m_AdjustedRawData,
                                                              pdata.RotEval.CurrentScaleFactorA,
                                                              pdata.RotEval.CurrentScaleFactorB,
                                                              pdata.RotEval.CurrentScaleFactorC,
                                                              pdata.RotEval.CurrentTransformer,
                                                              pdata.RotEval.Current_OffSet,
                                                              scm_config_dataset,
                                                              pdata.com.m_BelmemexAssetSectionId,
                                                              emax_test_type,
                                                              1,
                                                              pdata.com.m_Mode
                                                             )

                    If isSuccess Then
                        Dim ReEval1 = New RotEval(cs, pdata)
                        ReEval1.CalculateRotEval(False, 1, True)

                        pdata.RotEval.rawData = Nothing
                        pdata.RotEval.rawData = pdata.com.defRawData.Clone()

                        ' PFAmp runs only when a positive speed was found and its status is 0.
                        If pdata.RotEval.Speed > 0 And pdata.RotEval.Speed_lc_status = 0 Then
                            PFAmp(pdata)
                        End If

                        SetDefaultValues(pdata)

                        Dim rotor_saveObj As SaveRotorEvaluationData = New SaveRotorEvaluationData(pdata)
                        rotor_saveObj.Save(True, pdo_obj)
                    End If


                    ' The channel setup row and test creation below run even when the adjustment
                    ' failed, in which case no rotor results were saved first.
                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(pdata.com.m_TestDataTemplate)
                    Dim belmemex_test_event_channel_test_setup_row As DataRow = pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()
                    belmemex_test_event_channel_test_setup_row.Item("asset_uuid") = asset_uuid
                    belmemex_test_event_channel_test_setup_row.Item("belmemex_as_sect_id") = belmemex_asset_section_id
                    belmemex_test_event_channel_test_setup_row.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    belmemex_test_event_channel_test_setup_row.Item("gmt_last_updated") = DateTime.Now
                    belmemex_test_event_channel_test_setup_row.Item("test_type_id") = emax_test_type
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_site") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_site")
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_id") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_id")
                    belmemex_test_event_channel_test_setup_row.Item("rstat_type_code") = channel_belmemex_channel_items_table.Rows(0)("rstat_type_code")
                    belmemex_test_event_channel_test_setup_row.Item("lc_isPending") = channel_belmemex_channel_items_table.Rows(0)("lc_isPending")


                    pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(belmemex_test_event_channel_test_setup_row)

                    TestDataFiller.FillGMTEvent(pdata.com.m_TestDataTemplate, pdata.com)


                    Dim selectedEAM As DataSet = pdo_obj.getEAMOnEACList(ui_obj.activeSelection.segment.eamUUID.ToString())
                    If Not selectedEAM Is Nothing Then
                        Dim selectedEAC As DataSet
                        selectedEAC = pdo_obj.getEACAgent(selectedEAM.Tables(0).Rows(0).Item("eac_UUID").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("org_agent_site") = ui_obj.activeSelection.Agent.agent_org_site
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("agent_uuid") = ui_obj.activeSelection.Agent.agent_uuid
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("serial_number") = selectedEAM.Tables(0).Rows(0).Item("eam_serial").ToString()
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("eac_agent_uuid") = Guid.Parse(selectedEAC.Tables(0).Rows(0).Item("agent_uuid").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("measurement_source") = "3"
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("lc_test_status") = 1
                        pdo_obj.createTest(pdata.com.m_TestDataTemplate,,, False,,, ui_obj.activeSelection.Agent.agent_org_site)
                    End If

                ' The power branch builds the template content step by step, with separate fill
                ' calls, rather than through one Save call.
                Case "13", "21", "19"

                    pdata.power.RawData = Nothing
                    pdata.power.RawData = inRushLines

                    If create_csv_file = True Then
                        createDiagnosticModeCSV(pdata.power.RawData, 6, "POWER")
                    End If

                    pdata.power.Current_OffSet = 0
                    pdata.power.Voltage_OffSet = 0

                    ' Voltage and current scale factors, transformer ratios and offsets are all
                    ' passed, with pdata itself, to fill m_AdjustedRawData; the power calculation
                    ' runs only when this succeeds.
                    Dim isSuccess As Boolean = RawDataAdjustment.EAMAdjustPowerDataSCM(pdata.power.RawData.Clone(),
                                                              pdata.power.m_AdjustedRawData,
                                                              pdata.power.VoltageScaleFactorA,
                                                              pdata.power.VoltageScaleFactorB,
                                                              pdata.power.VoltageScaleFactorC,
                                                              pdata.power.CurrentScaleFactorA,
                                                              pdata.power.CurrentScaleFactorB,
                                                              pdata.power.CurrentScaleFactorC,
                                                              pdata.power.CurrentTransformer,
                                                              pdata.power.PotentialTransformer,
                                                              pdata.power.Current_OffSet,
                                                              pdata.power.Voltage_OffSet,
                                                              scm_config_dataset,
                                                              pdata.com.m_BelmemexAssetSectionId,
                                                              emax_test_type,
                                                              1,
                                                              ZenroLin.belmemex.emax.Mode.scm, pdata
                                                             )

                    If isSuccess Then
                        Dim pwr As New Power(cs, pdata)
                        If create_csv_file = True Then
                            ' The adjusted dump is written after a successful adjustment, so it
                            ' shows the data the power calculation works on.
                            createAdjustedDiagnosticModeCSV(pdata.power.m_AdjustedRawData, 6, "ADJUSTED_POWER")
                        End If

                        pdata.power.SampNum = num_samples
                        pdata.power.SampFreq = samp_freq
                        pdata.power.CarrierFreq = carrier_freq
                        ' The tech type id 9 is set just before the power results are calculated.
                        pdata.power.BelmemexTechTypeId = 9
                        pwr.Calc_PowerResults(1, "costanalysis")
                    End If

                    ' Number of six-value rows minus one, used as the upper bound. For 600 values,
                    ' (600 + 1) / 6 is about 100.17, which converts to 100, so the bound is 99 and
                    ' there are 100 rows.
                    Dim num_pwr_lines As Integer = ((pdata.power.RawData.Length + 1) / 6) - 1
                    Dim PrimaryVoltageValuesY(0 To num_pwr_lines) As Single
                    Dim PrimaryCurrentValuesY(0 To num_pwr_lines) As Single
                    Dim GenerationRealPowerValues(0 To num_pwr_lines) As Single
                    Dim GenerationReactivePowerValues(0 To num_pwr_lines) As Single
                    Dim MechanicalRealPowerValues(0 To num_pwr_lines) As Single
                    Dim EfficiencyValueValuesY(0 To num_pwr_lines) As Single

                    ' Splits the interleaved raw data into six series, one value per row per
                    ' series, in the order the file columns were read.
                    For i As Integer = 0 To num_pwr_lines
                        PrimaryVoltageValuesY(i) = pdata.power.RawData(((i) * 6) + 0)
                        PrimaryCurrentValuesY(i) = pdata.power.RawData(((i) * 6) + 1)
                        GenerationRealPowerValues(i) = pdata.power.RawData(((i) * 6) + 2)
                        GenerationReactivePowerValues(i) = pdata.power.RawData(((i) * 6) + 3)
                        MechanicalRealPowerValues(i) = pdata.power.RawData(((i) * 6) + 4)
                        EfficiencyValueValuesY(i) = pdata.power.RawData(((i) * 6) + 5)
                    Next


                    ' The template is fetched again only if it is missing at this point.
                    If pdata.com.m_TestDataTemplate Is Nothing Then pdata.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(pdata.com.m_TestTypeId, pdata.com.m_BelmemexAssetSectionId, pdata.com.m_AssetUUID, pdata.com.m_AssetOrgSite)

                    Dim belmemex_test_event_channel_test_setup_row As DataRow = pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()
                    belmemex_test_event_channel_test_setup_row.Item("asset_uuid") = asset_uuid
                    belmemex_test_event_channel_test_setup_row.Item("belmemex_as_sect_id") = belmemex_asset_section_id
                    belmemex_test_event_channel_test_setup_row.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    belmemex_test_event_channel_test_setup_row.Item("gmt_last_updated") = DateTime.Now
                    belmemex_test_event_channel_test_setup_row.Item("test_type_id") = emax_test_type
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_site") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_site")
                    belmemex_test_event_channel_test_setup_row.Item("last_upd_db_id") = channel_belmemex_channel_items_table.Rows(0)("last_upd_db_id")
                    belmemex_test_event_channel_test_setup_row.Item("rstat_type_code") = channel_belmemex_channel_items_table.Rows(0)("rstat_type_code")
                    belmemex_test_event_channel_test_setup_row.Item("lc_isPending") = channel_belmemex_channel_items_table.Rows(0)("lc_isPending")

                    pdata.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(belmemex_test_event_channel_test_setup_row)

                    ' num_tests is passed to getTestEventsByAssetList along with the section and
                    ' test type.
                    Dim num_tests As Integer
                    Dim ds_test_event As DataSet = pdo_obj.getTestEventsByAssetList(pdata.com.m_AssetOrgSite, pdata.com.m_AssetUUID,,,
                                                                                 pdata.com.m_BelmemexAssetSectionId,
                                                                                 pdata.com.m_TestTypeId,,,
                                                                                 True, num_tests)

                    TestDataFiller.FillGMTEvent(pdata.com.m_TestDataTemplate, pdata.com)

                    ' Test event data is filled after the GMT event, and both come before the
                    ' power rows are added.
                    TestDataFiller.FillTestEventData(pdata.com.m_TestDataTemplate, pdata.com)

                    Dim pwr_saveObj As SavePowerData = New SavePowerData(pdata)
                    pwr_saveObj.FillPowerTestEventNumData(pdata.com.m_TestDataTemplate, pdata.com.m_GMTTestDateTime, pdata.com.m_AssetUUID, pdata.com.m_AssetOrgSite)
                    ' Types 13 and 19 store the six series as power dynamic data; type 21 uses the
                    ' drive input variant.
                    If emax_test_type = 13 Or emax_test_type = 19 Then
                        pwr_saveObj.FillPowerDynamicData(pdata.com.m_TestDataTemplate, PrimaryVoltageValuesY, PrimaryCurrentValuesY, GenerationRealPowerValues, GenerationReactivePowerValues, MechanicalRealPowerValues, EfficiencyValueValuesY, Nothing)
                    ElseIf emax_test_type = 21 Then
                        pwr_saveObj.FillPowerDynamicData_DriveInput(pdata.com.m_TestDataTemplate, PrimaryVoltageValuesY, PrimaryCurrentValuesY, GenerationRealPowerValues, GenerationReactivePowerValues, MechanicalRealPowerValues, EfficiencyValueValuesY)
                    End If
                    pwr_saveObj.FillPowerScalarData(pdata.com.m_TestDataTemplate)

                    ' Raw data stored as Single arrays are turned into IEEE bytes and then a
                    ' Base64 string in place, so the template holds text for that column; DBNull
                    ' entries are left as they are.
                    If Not pdata.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data") Is Nothing Then
                        For Each rowRawData In pdata.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data").Rows
                            If rowRawData.Item("raw_data").GetType().ToString().ToLower() <> "system.dbnull" Then
                                Dim tmpRawData() As Single = CType(rowRawData.Item("raw_data"), Single())
                                Dim tmpBuffer() As Byte = Nothing

                                General.IEEEtoBinary(tmpRawData, tmpBuffer)
                                Dim tmpBase64String As String = Convert.ToBase64String(tmpBuffer)
                                rowRawData.Item("raw_data") = tmpBase64String
                            End If
                        Next
                    End If

                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(pdata.com.m_TestDataTemplate)
                    ' The UI reference is set on pdata again before the event fields are read from
                    ' ui_obj.
                    pdata.setUiRef(ui_obj)
                    Dim selectedEAM As DataSet = pdo_obj.getEAMOnEACList(ui_obj.activeSelection.segment.eamUUID.ToString())
                    If Not selectedEAM Is Nothing Then
                        Dim selectedEAC As DataSet
                        selectedEAC = pdo_obj.getEACAgent(selectedEAM.Tables(0).Rows(0).Item("eac_UUID").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("org_agent_site") = ui_obj.activeSelection.Agent.agent_org_site
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("agent_uuid") = ui_obj.activeSelection.Agent.agent_uuid
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("serial_number") = selectedEAM.Tables(0).Rows(0).Item("eam_serial").ToString()
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("eac_agent_uuid") = Guid.Parse(selectedEAC.Tables(0).Rows(0).Item("agent_uuid").ToString())
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("measurement_source") = "3"
                        pdata.com.m_TestDataTemplate.Tables("belmemex_test_event").Rows(0).Item("lc_test_status") = 1
                        pdo_obj.createTest(pdata.com.m_TestDataTemplate,,, False,,, ui_obj.activeSelection.Agent.agent_org_site)
                    End If

            End Select


            ' Returns the filled ActiveTestData, including the calculated results, once the branch
            ' for the test type has finished.
            Return pdata
        Catch ex As Exception
            ' On any exception the caller gets a string starting with "ProcessEAMRequest - EX:"
            ' followed by the full exception text instead of pdata.
            Return "ProcessEAMRequest - EX:" & ex.ToString
        End Try
    End Function

End Class
