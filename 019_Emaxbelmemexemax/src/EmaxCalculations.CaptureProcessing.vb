' Turns one asset's JSON capture packet into an ActiveTestData object, and keeps rolling per-asset
' error logs for captures that fail. ProcessEAMCaptureATD parses the packet and builds sensor
' conversion ratios and channel-to-phase maps from the SCM configuration dataset through
' buildMappingDictionaries. It then decodes each Base64 raw-data block, seeds the test object with
' processEAMSetInitATD and hands it to setEAMATDBasedOnTestType. An exception that reaches its
' outer handler is written out by createEAMCaptureErrorLog, and the caller gets a string instead
' of the object. getLogFileName sorts an asset's numbered log files by suffix, highest first,
' prunes the surplus and moves to the next suffix once the current file is too large.
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports Utility = belmemex.util
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.C1Report
Imports C1.Win.C1Chart
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class EmaxCalculations
    Implements ICloneable

#Region "EAM Calculations"

    ''' <summary>
    ''' The function has no declared return type, so it returns Object. On success that is the
    ''' filled ActiveTestData. On any failure that reaches the outer Catch it is a string starting
    ''' "ProcessEAMRequest - EX:", so callers must check the runtime type.
    ''' </summary>
    Public Function ProcessEAMCaptureATD(show_capture_data_internal_bod As String, asset_org_site As String, asset_uuid As String,
                                      pdo_object As Object, cost_analysis_object As Object, charting_object As Object,
                                      scm_config_dataset As DataSet, sections_summary_dataset As DataSet,
                                      Optional diagnostic_file_path As String = "", Optional create_csv As Boolean = False)

        ' A copy of the body is kept so that the error log can write an "internal" and an
        ' "original" section. This method never reassigns the parameter.
        Dim show_capture_data_original_bod As String = show_capture_data_internal_bod

        Try

            ' Do we have an active diagnostic file path?
            Dim is_diagnostic_run As Boolean = False
            If diagnostic_file_path <> "" Then
                is_diagnostic_run = True
            End If

            ' Initialize dictionaries that hold EAM parameters
            Dim raw_data_capture_mapping As New Dictionary(Of String, String)
            ' Keys are physical channel numbers as strings (for example "1") and values are phase
            ' labels V1–V3 or C1–C3. buildMappingDictionaries fills it.
            Dim physical_channel_mapping As New Dictionary(Of String, String)
            ' Holds a conversion ratio per phase label. processEAMSetInitATD reads it to set the
            ' voltage and current sensor factors.
            Dim electrical_measurement_mapping As New Dictionary(Of String, Double)

            ' Get the data-packet components
            Dim initial_json_package As JObject = JObject.Parse(show_capture_data_internal_bod)
            ' The test type is read from its own parse of the same body. It is later passed to
            ' setEAMATDBasedOnTestType to choose the processing path.
            Dim test_type_id As Int16 = Convert.ToInt16(initial_json_package("captureData")("test_type_id"))

            Dim json_package As JObject = JObject.Parse(show_capture_data_internal_bod)
            Dim capture_data_array As JArray = json_package("captureData")("captureDataBlock")
            Dim scm_config_array As JArray = json_package("captureData")("scmConfigurationBlock")
            ' Test setup parameters of the asset
            Dim q_belmemex_ts_num_data_by_asset_data_array As JArray = json_package("captureData")("q_belmemex_ts_num_data_by_asset")

            ' assets
            Dim belmemex_as_sect_name As String = ""
            Dim belmemex_class_name As String = ""
            Dim belmemex_as_sect_id As Integer
            Dim ref_belmemex_as_sect_id As Integer
            ' RAW Data
            Dim raw_data_base64 As String = ""
            Dim raw_data_bytes() As Byte
            Dim raw_data As Single() = Nothing
            Dim raw_data_array() As Integer = Nothing
            Dim diagnostic_raw_data_array() As Integer = Nothing
            ' This empty dataset is replaced by the one from createEAMCaptureRawDataSet. The
            ' q_belmemex_test_raw_data table of that dataset drives the decoding loop.
            Dim q_processed_ptr_data_ds As New DataSet

            Dim channel_items_datatable As DataTable
            Dim channel_datatable As DataTable
            Dim q_belmemex_ts_channel_num_data_by_channel_dt As DataTable

            ' Setup some mapping dictionaries
            If Not scm_config_dataset Is Nothing Then
                ' When scm_config_dataset is Nothing this block is skipped. The section id stays
                ' 0, the names stay empty, both mapping dictionaries stay empty and the three
                ' datatables stay Nothing.
                channel_items_datatable = scm_config_dataset.Tables("q_belmemex_channel_items")
                channel_datatable = scm_config_dataset.Tables("q_belmemex_channel_num_data")
                ' The test section is taken from the first row of the capture table, so that table
                ' must exist and have at least one row.
                belmemex_as_sect_id = scm_config_dataset.Tables("capture").Rows(0)("test_section")
                q_belmemex_ts_channel_num_data_by_channel_dt = scm_config_dataset.Tables("q_belmemex_ts_channel_num_data_by_channel")

                ' The integer section id is compared with the row's value as a string. If no
                ' summary row matches, FirstOrDefault gives Nothing and the next line throws into
                ' the outer Catch.
                Dim ref_tech_summary_row As DataRow = sections_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id").Rows.Cast(Of Object)().Where(Function(column) column.Item("belmemex_as_sect_id").ToString() = belmemex_as_sect_id).FirstOrDefault()
                ref_belmemex_as_sect_id = ref_tech_summary_row("belmemex_as_sect_id")
                belmemex_as_sect_name = ref_tech_summary_row("belmemex_as_sect_name")
                belmemex_class_name = ref_tech_summary_row("belmemex_class_name")

                ' channel_items_datatable is passed as buildMappingDictionaries' channel table.
                ' The ratios and channel numbers therefore come from the channel items rows, not
                ' from q_belmemex_channel_num_data.
                buildMappingDictionaries(scm_config_dataset, channel_items_datatable, ref_belmemex_as_sect_id, electrical_measurement_mapping, physical_channel_mapping)

            End If


            ' Set-up the new dataset that will hang the ptr data for capture
            q_processed_ptr_data_ds = createEAMCaptureRawDataSet(capture_data_array, raw_data_capture_mapping, physical_channel_mapping)

            ' Get capture data from the diagnostic file to create the RAW data array.
            If is_diagnostic_run = True Then
                Try
                    ' If the path does not point to an existing file, the run falls back to normal
                    ' processing. Any exception while reading the file is swallowed here.
                    If diagnostic_file_path <> "" AndAlso File.Exists(diagnostic_file_path) Then
                        ' Device type -1 uses the test type id instead of the section type id
                        setATDRawDataFromSCVFile(diagnostic_file_path, -1, Nothing, diagnostic_raw_data_array)
                    Else
                        is_diagnostic_run = False
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Each row's name must be a key that createEAMCaptureRawDataSet put in
            ' raw_data_capture_mapping. A missing key throws KeyNotFoundException, and an empty
            ' value throws the explicit exception below. Both end in the outer Catch.
            For Each raw_data_row As DataRow In q_processed_ptr_data_ds.Tables("q_belmemex_test_raw_data").Rows
                ' Get Base64String value from Raw Data Capture Dictionary object
                raw_data_base64 = raw_data_capture_mapping(raw_data_row("name"))

                If String.IsNullOrEmpty(raw_data_base64) Then
                    Throw New Exception("ProcessEAMCaptureATD EAM Raw Data is Null : " & raw_data_row("name"))
                End If
                ' An invalid Base64 string throws FormatException, which is also handled by the
                ' outer Catch.
                raw_data_bytes = Convert.FromBase64String(raw_data_base64)
                Utility.General.BinarytoIEEE(raw_data_bytes, raw_data)
                ' The row keeps the Single values. raw_data_array is overwritten on every pass, so
                ' only the last row's values, converted to Int32, reach processEAMSetInitATD as
                ' defRawData.
                raw_data_row("raw_data") = raw_data

                ' Convert the raw data to the integer raw data array
                raw_data_array = Array.ConvertAll(raw_data, Function(str) Convert.ToInt32(str))
            Next

            Dim atd As New ActiveTestData

            ' Validate and set all the other types of attributes that are embedded in the captureData
            processEAMSetInitATD(atd, pdo_object, asset_org_site, asset_uuid, ref_belmemex_as_sect_id, belmemex_as_sect_name, belmemex_class_name, q_belmemex_ts_num_data_by_asset_data_array, electrical_measurement_mapping, json_package, raw_data_array, scm_config_dataset)

            ' The next test time comes from the Nameplate row whose Item is "NpFreq". A missing
            ' table or row, or a non-numeric Value, makes the lookup throw, and the value then
            ' defaults to 60.
            Dim nextTestTime As Integer
            Try
                'Get Next Test Time from scm_config_dataset
                Dim nameplate_row As DataRow = scm_config_dataset.Tables("Nameplate").Rows.Cast(Of Object)().Where(Function(column) column("Item") = "NpFreq").FirstOrDefault()
                nextTestTime = Convert.ToInt32(nameplate_row("Value").ToString())
            Catch ex As Exception
                nextTestTime = 60
            End Try

            ' Most state gathered above goes in here: the test type, the channel tables, the
            ' decoded raw-data dataset, the diagnostic array and flag, and the charting and cost
            ' objects. This call fills in the rest of atd.
            setEAMATDBasedOnTestType(atd, test_type_id, q_belmemex_ts_channel_num_data_by_channel_dt, json_package, pdo_object, q_processed_ptr_data_ds, nextTestTime, create_csv, channel_items_datatable, scm_config_dataset, asset_uuid, ref_belmemex_as_sect_id, diagnostic_raw_data_array, is_diagnostic_run, charting_object, cost_analysis_object)

            Return atd

        Catch ex As Exception
            ' Log errors to a text file
            createEAMCaptureErrorLog(asset_uuid, ex, show_capture_data_internal_bod, show_capture_data_original_bod)

            ' The error text is returned rather than rethrown, after the log write, which swallows
            ' its own failures.
            Return "ProcessEAMRequest - EX:" & ex.ToString
        End Try

    End Function

    'Some Cost Centers do not have a Current Channel and are just using '0' or 'N/A'.
    'When no capture table exists, one is created from the valid application type.
    Private Sub checkCaptureTableProcedure(ByRef scm_config_dataset As DataSet, emax_test_type As String, belmemex_as_sect_id As String, channel_items_datatable As DataTable)

        ' Validate if a Capture datatable exists, if not create one.
        If scm_config_dataset.Tables.Contains("capture") = False Then
            ' The table is added only when no "capture" table exists, so an existing capture table
            ' is left unchanged. scm_config_dataset is ByRef, but the table is added to the same
            ' DataSet object.
            scm_config_dataset.Tables.Add(Utility.General.hasValidApplicationType(emax_test_type, belmemex_as_sect_id, channel_items_datatable, scm_config_dataset))
        End If

    End Sub

    ''' <summary>
    ''' Writes the exception text and both JSON bodies, appending to the file chosen by
    ''' getLogFileName. If the log directory is missing it is created. Otherwise files in the
    ''' ErrorLog folder that were last accessed more than five days ago are deleted first. Every
    ''' failure in here is swallowed.
    ''' </summary>
    Private Sub createEAMCaptureErrorLog(asset_uuid As String, incoming_exception As Exception, show_capture_data_internal_bod As String, show_capture_data_original_bod As String)
        Try
            Dim error_log_file_name As String = getLogFileName(asset_uuid)
            Dim error_log_file_info As FileInfo = New FileInfo(error_log_file_name)
            Dim txtLogger As StreamWriter
            If error_log_file_info.Directory.Exists = False Then
                Directory.CreateDirectory(error_log_file_info.DirectoryName)
            Else
                ' The folder is rebuilt from the executing assembly's CodeBase, as in
                ' getLogFileName. The age purge therefore runs over the same ErrorLog folder that
                ' holds the per-asset files.
                Dim errorLogFolder As String = New Uri(Path.GetDirectoryName(Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\").LocalPath
                Dim filePaths() As String = Directory.GetFiles(errorLogFolder)
                For Each filePath As String In filePaths
                    Dim fInfo = New FileInfo(filePath)
                    ' For example, a file last accessed six days ago is deleted, and one accessed
                    ' four days ago is kept.
                    If fInfo.LastAccessTime < DateTime.Now.AddDays(-5) Then
                        fInfo.Delete()
                    End If
                Next
            End If
            ' The second argument True opens the file for appending, so several failures for one
            ' asset pile up in the same numbered file until getLogFileName moves on.
            txtLogger = My.Computer.FileSystem.OpenTextFileWriter(error_log_file_name, True)
            txtLogger.WriteLine(incoming_exception.ToString())
            txtLogger.WriteLine("===============Json Internal BOD below ================")
            txtLogger.WriteLine(show_capture_data_internal_bod)
            txtLogger.WriteLine("===============Json ORIGINAL BOD below ================")
            txtLogger.WriteLine(show_capture_data_original_bod)
            txtLogger.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a path of the form _eamFileName &amp; asset_uuid &amp; "_" &amp; suffix &amp; ".txt"
    ''' inside ErrorLog next to the assembly. The name reuses the highest existing suffix unless
    ''' that file has reached the size limit.
    ''' </summary>
    Private Function getLogFileName(asset_uuid As String) As String
        Dim error_log_folder As String
        error_log_folder = New Uri(Path.GetDirectoryName(Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog").LocalPath
        Dim file_name = _eamFileName + asset_uuid
        Dim file_suffix = 0

        Try

            ' This returns full paths sorted by suffix, highest first. If the folder does not
            ' exist, EnumerateFiles throws and the Catch below picks suffix 1.
            Dim asset_log_files_array = getAssetLogFileArrayList(error_log_folder, asset_uuid)
            ' Pruning runs before the name is chosen. It only removes entries at index
            ' _maxAssetErrorLogArchive and above, so index 0, used next, survives.
            cleanUpErrorLogArchiveFolder(asset_log_files_array, error_log_folder)

            'get the latest file name 
            Dim file_nam_parts = IO.Path.GetFileName(asset_log_files_array(0)).Replace(".txt", "").Split("_")
            ' The suffix is read only when the extension-less name splits into exactly three
            ' underscore-separated parts. If the asset has no files, indexing element 0 throws and
            ' the Catch yields suffix 1.
            If file_nam_parts.Length = 3 Then
                ' file_suffix is an inferred Integer and the part is a string, so a non-numeric
                ' part throws here and also ends in the Catch.
                file_suffix = file_nam_parts(2)
            End If
            file_name = _eamFileName & asset_uuid & "_" & file_suffix & ".txt"
            Dim error_log_file_name As String = System.IO.Path.Combine(error_log_folder, file_name)
            If File.Exists(error_log_file_name) = True Then

                Dim error_log_file_info As FileInfo = New FileInfo(error_log_file_name)
                ' The file's Length is compared with _errorLogFileMaxSizeInKB. When the current
                ' "_2" file reaches it, the name moves to "_3". Below the limit, "_2" is reused.
                If error_log_file_info.Length >= _errorLogFileMaxSizeInKB Then
                    'add next file 
                    file_name = _eamFileName & asset_uuid & "_" & (file_suffix + 1) & ".txt"
                End If
            End If

        Catch ex As Exception
            'eat it 
            file_name = _eamFileName & asset_uuid & "_" & (file_suffix + 1) & ".txt"
        End Try

        Return System.IO.Path.Combine(error_log_folder, file_name)


    End Function


    ''' <summary>
    ''' Finds the asset's files by prefix match on _eamFileName &amp; asset_uuid. They are sorted
    ''' with errorLogFileNameComparer, so the highest numeric suffix comes first and files without a
    ''' readable suffix (-1) come last.
    ''' </summary>
    Private Function getAssetLogFileArrayList(error_log_folder As String, asset_uuid As String) As String()


        'get list of log files for the asset
        Dim file_wildcard As String = _eamFileName + asset_uuid


        Dim sortedfiles = System.IO.Directory.EnumerateFiles(error_log_folder).Where(Function(file_path) IO.Path.GetFileName(file_path).StartsWith(file_wildcard)).ToArray()

        Array.Sort(sortedfiles, AddressOf errorLogFileNameComparer)


        Return sortedfiles

    End Function
    ''' <summary>
    ''' The array must already be sorted with the highest suffix first. The loop deletes from the
    ''' end down to index _maxAssetErrorLogArchive, keeping the first _maxAssetErrorLogArchive
    ''' files. With 7 files and a limit of 5, indexes 6 and 5, the two lowest suffixes, are removed.
    ''' </summary>
    Private Sub cleanUpErrorLogArchiveFolder(existing_files_array As String(), error_log_folder As String)

        If existing_files_array.Length > _maxAssetErrorLogArchive Then
            For i = existing_files_array.Length - 1 To _maxAssetErrorLogArchive Step -1
                ' The entries are already full paths from EnumerateFiles, and Path.Combine returns
                ' its second argument when that is rooted, so the combine leaves them unchanged.
                Dim filePath As String = IO.Path.Combine(error_log_folder, existing_files_array(i))
                'file exists and max limit delete the file
                Try
                    System.IO.File.Delete(filePath)
                Catch ex As Exception
                    ' eat it 
                End Try

            Next
        End If
    End Sub

    ''' <summary>
    ''' Compares two log file names by their third underscore-separated part. A name without exactly
    ''' three parts counts as -1.
    ''' </summary>
    Private Function errorLogFileNameComparer(item_1 As String, item_2 As String) As Integer

        Dim suffix_1 As Integer = -1
        Dim suffix_2 As Integer = -1

        Dim file_nam_parts = IO.Path.GetFileName(item_1).Replace(".txt", "").Split("_")
        If file_nam_parts.Length = 3 Then
            suffix_1 = file_nam_parts(2)
        End If

        file_nam_parts = IO.Path.GetFileName(item_2).Replace(".txt", "").Split("_")
        If file_nam_parts.Length = 3 Then
            suffix_2 = file_nam_parts(2)
        End If

        ' The arguments are reversed to sort highest first. For suffixes 1 and 3 this returns a
        ' positive value, so the "_3" file sorts ahead of the "_1" file.
        Return suffix_2.CompareTo(suffix_1)

    End Function


    ''' <summary>
    ''' For each capture row, picks the first channel row with the matching upper-case
    ''' application_type and a physical_channel below 4. It computes ratio = fixed_conversion_factor
    ''' / (magnelab_ratio * sensor_ratio), so 100 / (10 * 2) gives 5, and uses that ratio for all
    ''' three phases. Phases are mapped to consecutive channels: base 1 gives "1"→V1, "2"→V2,
    ''' "3"→V3. If no channel row matches, indexing Nothing throws to the caller.
    ''' </summary>
    Private Sub buildMappingDictionaries(scm_config_dataset As DataSet, channel_datatable As DataTable, ref_belmemex_as_sect_id As Integer, ByRef calculated_conversion_mapping As Dictionary(Of String, Double), ByRef physical_channel_mapping As Dictionary(Of String, String))
        For Each capture_dr As DataRow In scm_config_dataset.Tables("capture").Rows()

            Dim application_type = capture_dr("application_type").ToString().ToLower()
            Select Case application_type
                Case "voltage"
                    Dim channelVOperationalData As DataRow = channel_datatable.Rows.Cast(Of Object)().Where(Function(column) (column.Item("application_type") = "VOLTAGE" And column.Item("physical_channel") < 4)).FirstOrDefault()
                    Dim ratio As Double = (Convert.ToDouble(channelVOperationalData("fixed_conversion_factor"))) / (Convert.ToDouble(channelVOperationalData("magnelab_ratio")) * Convert.ToDouble(channelVOperationalData("sensor_ratio")))
                    ' This guard keeps a second voltage capture row from adding the V keys twice.
                    ' The ratio above is still computed first.
                    If Not calculated_conversion_mapping.ContainsKey("V1") Then
                        calculated_conversion_mapping.Add("V1", ratio)
                        calculated_conversion_mapping.Add("V2", ratio)
                        calculated_conversion_mapping.Add("V3", ratio)
                        ' Dictionary.Add throws ArgumentException when another application type
                        ' already mapped the same channel number. An example is voltage and
                        ' current rows that share base channel 1.
                        physical_channel_mapping.Add(channelVOperationalData("physical_channel").ToString().Trim(), "V1")
                        physical_channel_mapping.Add((CInt(channelVOperationalData("physical_channel")) + 1).ToString().Trim(), "V2")
                        physical_channel_mapping.Add((CInt(channelVOperationalData("physical_channel")) + 2).ToString().Trim(), "V3")
                    End If
                Case "current"
                    Dim channelCOperationalData As DataRow = channel_datatable.Rows.Cast(Of Object)().Where(Function(column) (column.Item("application_type") = "CURRENT" And column.Item("physical_channel") < 4)).FirstOrDefault()
                    Dim ratio As Double = (Convert.ToDouble(channelCOperationalData("fixed_conversion_factor"))) / (Convert.ToDouble(channelCOperationalData("magnelab_ratio")) * Convert.ToDouble(channelCOperationalData("sensor_ratio")))
                    ' The current and inrush cases share the C1–C3 keys. Whichever of the two
                    ' capture rows comes first sets the current ratio and channels, and the other
                    ' is skipped.
                    If Not calculated_conversion_mapping.ContainsKey("C1") Then
                        calculated_conversion_mapping.Add("C1", ratio)
                        calculated_conversion_mapping.Add("C2", ratio)
                        calculated_conversion_mapping.Add("C3", ratio)
                        physical_channel_mapping.Add(channelCOperationalData("physical_channel").ToString().Trim(), "C1")
                        physical_channel_mapping.Add((CInt(channelCOperationalData("physical_channel")) + 1).ToString().Trim(), "C2")
                        physical_channel_mapping.Add((CInt(channelCOperationalData("physical_channel")) + 2).ToString().Trim(), "C3")
                    End If
                Case "inrush"
                    Dim channelNullCOperationalData As DataRow = channel_datatable.Rows.Cast(Of Object)().Where(Function(column) (column.Item("application_type") = "INRUSH" And column.Item("physical_channel") < 4)).FirstOrDefault()
                    Dim ratio As Double = (Convert.ToDouble(channelNullCOperationalData("fixed_conversion_factor"))) / (Convert.ToDouble(channelNullCOperationalData("magnelab_ratio")) * Convert.ToDouble(channelNullCOperationalData("sensor_ratio")))
                    If Not calculated_conversion_mapping.ContainsKey("C1") Then
                        calculated_conversion_mapping.Add("C1", ratio)
                        calculated_conversion_mapping.Add("C2", ratio)
                        calculated_conversion_mapping.Add("C3", ratio)
                        physical_channel_mapping.Add(channelNullCOperationalData("physical_channel").ToString().Trim(), "C1")
                        physical_channel_mapping.Add((CInt(channelNullCOperationalData("physical_channel")) + 1).ToString().Trim(), "C2")
                        physical_channel_mapping.Add((CInt(channelNullCOperationalData("physical_channel")) + 2).ToString().Trim(), "C3")
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Fills the common block of the new ActiveTestData in a fixed order. First come the sensor
    ''' factors and raw data, then identity and section fields, then the JSON test setup parameters,
    ''' then the SCM channel settings. Later steps overwrite earlier ones, so the SCM phase settings
    ''' win over the setup parameters.
    ''' </summary>
    Private Sub processEAMSetInitATD(ByRef active_test_data As ActiveTestData, ByRef pdo_object As Object,
                                   asset_org_site As String, asset_uuid As String, belmemex_as_section_id As Integer, belmemex_as_section_name As String, belmemex_class_name As String, test_setup_json_array As JArray,
                                      calculated_conversion_mapping As Dictionary(Of String, Double),
                                      jobj_results As JObject, raw_data() As Integer, scm_config_dataset As DataSet)

        ' Path.Combine with a single element returns it unchanged, so this is the executing
        ' assembly's directory as a local path.
        active_test_data.assemblyLocation =
        Path.Combine({New Uri(Path.GetDirectoryName([Assembly].GetExecutingAssembly().CodeBase)).LocalPath})

        active_test_data.com.m_TestTypeId = Convert.ToInt32(jobj_results("captureData")("test_type_id"))

        ' Voltage sensor factors
        If calculated_conversion_mapping.ContainsKey("V1") Then
            ' The three voltage factors are set only when buildMappingDictionaries produced V1.
            ' Otherwise the values already in com are kept. The same rule holds for the current
            ' factors.
            active_test_data.com.defVSFactorA = calculated_conversion_mapping("V1")
            active_test_data.com.defVSFactorB = calculated_conversion_mapping("V2")
            active_test_data.com.defVSFactorC = calculated_conversion_mapping("V3")
        End If
        ' Current sensor factors
        If calculated_conversion_mapping.ContainsKey("C1") Then
            active_test_data.com.defCSFactorA = calculated_conversion_mapping("C1")
            active_test_data.com.defCSFactorB = calculated_conversion_mapping("C2")
            active_test_data.com.defCSFactorC = calculated_conversion_mapping("C3")
        End If

        active_test_data.com.defProbeSetting = 20
        active_test_data.com.defRawData = raw_data

        active_test_data.com.m_Mode = Mode.eTest
        active_test_data.com.m_AssetTypeID = "1"
        active_test_data.com.m_AssetOrgSite = asset_org_site
        active_test_data.com.m_AssetUUID = asset_uuid
        ' The test time is the current UTC time turned into text and passed to
        ' convertTestDateTimeStandardFormat with 0 as its second argument.
        active_test_data.com.m_GMTTestDateTime = Utility.General.convertTestDateTimeStandardFormat(DateTime.Now.ToUniversalTime.ToString(), 0)

        active_test_data.com.m_BelmemexAssetSectionId = belmemex_as_section_id
        active_test_data.com.m_BelmemexAssetSectionName = belmemex_as_section_name.ToLower()
        active_test_data.com.m_BelmemexTechClassName = belmemex_class_name.ToUpper()
        active_test_data.com.m_BelmemexTechClassId = 2
        active_test_data.com.m_testLocItemID = 1
        active_test_data.com.m_isBaseline = 0
        active_test_data.com.m_TestDataQuality = eDataQuality.eGood

        ' pdo_object is typed Object, so this call and getSegmentConnectionInfo below are bound
        ' late, at run time.
        active_test_data.com.m_AssetSummary = pdo_object.getBelmeMexAssetSummaryList(active_test_data.com.m_AssetOrgSite, active_test_data.com.m_AssetUUID)


        active_test_data.com.isAutoTest = True

        ' Apply the test setup parameters
        For i As Integer = 0 To test_setup_json_array.Children.Count - 1
            ' Each setup entry is dispatched on ts_nc_id and its data_value is stored as Int32 on
            ' com. Ids that match no case change nothing.
            Dim test_setup = CType(test_setup_json_array(i), JObject)

            Select Case CInt(test_setup("ts_nc_id"))
                Case 1
                    active_test_data.com.defCurrentTransScale = Convert.ToInt32(test_setup("data_value"))
                Case 7
                    active_test_data.com.defPotentialTransScale = Convert.ToInt32(test_setup("data_value"))
                Case 8
                    active_test_data.com.defPhaseConfiguration = Convert.ToInt32(test_setup("data_value"))
                Case 21
                    active_test_data.com.defPhaseAngle = Convert.ToInt32(test_setup("data_value"))
                Case 9
                    active_test_data.com.defPhaseRotationSeq = Convert.ToInt32(test_setup("data_value"))
                ' Ids 19 and 24 are matched explicitly but do nothing, the same as unlisted ids.
                Case 19, 24
                Case 12
                    active_test_data.com.defMissingCurrents = Convert.ToInt32(test_setup("data_value"))
            End Select
        Next

        ' Whatever ts_nc_id 1 and 7 set above, both transformer scales end as 1.
        active_test_data.com.defCurrentTransScale = 1
        active_test_data.com.defPotentialTransScale = 1

        ' Call RawDataAdjustment function to get slot_numbers for Capture
        Dim ctfactor As String = "2"
        Dim ptfactor As String = ""
        Try
            ' Failures in the segment lookup or the slot calculation are swallowed, so
            ' initialization goes on to the SCM phase settings.
            Dim segmentDS As DataSet = pdo_object.getSegmentConnectionInfo("", "", asset_uuid)
            RawDataAdjustment.getVoltageAndCurrentSlots(active_test_data.com.m_TestTypeId, belmemex_as_section_id, scm_config_dataset, ctfactor, ptfactor, segmentDS)
        Catch ex As Exception

        End Try

        ' Phase settings from the SCM configuration overwrite the setup parameters
        Dim row_item_connection As DataRow = scm_config_dataset.Tables("q_belmemex_channel_num_data").Rows.Cast(Of Object)().Where(Function(column) column.Item("data_code") = "MISSING_CONNECTION").FirstOrDefault()
        ' Each lookup takes the first q_belmemex_channel_num_data row with that data_code. A
        ' setting without a row keeps the value from the setup loop, and a row that is found
        ' replaces it.
        Dim row_item_configuration As DataRow = scm_config_dataset.Tables("q_belmemex_channel_num_data").Rows.Cast(Of Object)().Where(Function(column) column.Item("data_code") = "PHASE_CONFIGURATION").FirstOrDefault()
        Dim row_item_angle As DataRow = scm_config_dataset.Tables("q_belmemex_channel_num_data").Rows.Cast(Of Object)().Where(Function(column) column.Item("data_code") = "PHASE_ANGLE").FirstOrDefault()
        Dim row_item_sequence As DataRow = scm_config_dataset.Tables("q_belmemex_channel_num_data").Rows.Cast(Of Object)().Where(Function(column) column.Item("data_code") = "PHASE_ROTATION_SEQUENCE").FirstOrDefault()
        If Not IsNothing(row_item_configuration) Then
            active_test_data.com.defPhaseConfiguration = Convert.ToInt32(row_item_configuration("data_value"))

        End If
        If Not IsNothing(row_item_angle) Then
            active_test_data.com.defPhaseAngle = Convert.ToInt32(row_item_angle("data_value"))

        End If
        If Not IsNothing(row_item_connection) Then
            active_test_data.com.defMissingCurrents = Convert.ToInt32(row_item_connection("data_value"))

        End If
        If Not IsNothing(row_item_sequence) Then
            active_test_data.com.defPhaseRotationSeq = Convert.ToInt32(row_item_sequence("data_value"))

        End If

    End Sub

#End Region

End Class
