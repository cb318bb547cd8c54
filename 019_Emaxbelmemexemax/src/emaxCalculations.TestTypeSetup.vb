' Turns one captured test into calculated results and a filled test-data template, choosing the
' processing path by test type. Capture metadata (sample count, sampling frequency, sample
' frequency factor) is read from the JSON results. Setup values come from channel-number rows. Raw
' samples come either from a simulation CSV under c:\misc\EAMData, when that file exists, or from
' the raw test dataset. Each branch fills its type-specific part of ActiveTestData, runs the
' matching calculations class on it and records the outcome in
' active_test_data.com.m_TestDataTemplate, which is fetched through the late-bound pdo_obj after
' FillATDBasedOnTest. The demodulation, eccentricity and rotor branches keep a cloned copy of the
' raw samples in com.defRawData, so work can run on adjusted data while the capture as read is put
' back before saving.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.IO
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient


Partial Public Class EmaxCalculations
    Implements ICloneable


    ''' <summary>
    ''' Results go back through active_test_data and its template, not through a return value.
    ''' jobj_results must hold captureData with num_sample and captureEventData.actual_samp_freq,
    ''' because both are read before any branch is chosen. Most branches also read samp_freq_factor.
    ''' </summary>
    Private Sub setEAMATDBasedOnTestType(ByRef active_test_data As ActiveTestData, ByVal test_type_id As Int16, ByRef channel_num_data_ts_datatable As DataTable, ByRef jobj_results As JObject, ByVal pdo_obj As Object, ByRef raw_test_dataset As DataSet,
                                         ByVal carrier_freq As Integer, ByVal create_csv As Boolean, ByRef channel_items_datatable As DataTable, ByVal scm_config_dataset As DataSet, ByVal asset_uuid As String, ByVal belmemex_section_id As Integer, ByRef csv_raw_data_array() As Integer, ByVal diagnostic_mode As Boolean,
                                         ByVal charting_obj As Object, ByVal cost_analysis_object As Object)
        Dim num_samples As Integer = Convert.ToInt32(jobj_results("captureData")("num_sample"))
        Dim samp_freq As Single = Convert.ToSingle(jobj_results("captureData")("captureEventData")("actual_samp_freq"))
        Dim ref_objs As New ReferenceObjects()
        active_test_data.setpdoRef(pdo_obj)
        Dim c_directory As String
        ' Only these three startup-style tests read the channel-number setup rows. They fix
        ' capture type, capture length and expected sample count before FillATDBasedOnTest runs.
        ' Each lookup expects a row with the given ts_nc_id to be present in
        ' channel_num_data_ts_datatable.
        If test_type_id = BelmemexTestTypes.eInrush Or test_type_id = BelmemexTestTypes.ePumpProblem Or test_type_id = BelmemexTestTypes.eDragToMeasureStartupTime Then

            Dim channel_number_drv_mod_row As DataRow = channel_num_data_ts_datatable.Rows.Cast(Of Object)().Where(
                    Function(column) column.Item("ts_nc_id").Equals(emaxAcqCaptureTestSetUpChannelNumbers.ecDriveMode)).FirstOrDefault()

            ' Drive mode "6" selects raw waveform capture. "1" and any other value fall through to
            ' RMS capture, so unrecognised modes are treated as RMS.
            If channel_number_drv_mod_row("data_value") = "6" Then
                active_test_data.inrush.CaptureType = eInRushCaptureType.RawData
            ElseIf channel_number_drv_mod_row("data_value") = "1" Then
                active_test_data.inrush.CaptureType = eInRushCaptureType.RMSData
            Else
                active_test_data.inrush.CaptureType = eInRushCaptureType.RMSData
            End If
            Dim channel_number_drv_item_val_row As DataRow = channel_num_data_ts_datatable.Rows.Cast(Of Object)().Where(
                    Function(column) column("ts_nc_id") = "5").FirstOrDefault()

            ' Capture length comes from setup row 5, and an empty value defaults to 15.
            If Not String.IsNullOrEmpty(channel_number_drv_item_val_row("data_value").ToString()) Then
                active_test_data.inrush.CaptureLength = Convert.ToInt16(channel_number_drv_item_val_row("data_value").ToString())
            Else
                active_test_data.inrush.CaptureLength = 15
            End If

            Dim channel_number_data_ts_row As DataRow = channel_num_data_ts_datatable.Rows.Cast(Of
            Object)().Where(Function(column) column("ts_nc_id") = "2").FirstOrDefault()

            ' When setup row 2 holds 2, the expected sample count is the decimated capture plus
            ' extra length from row 6. For example, num_samples 12000, factor 4 and row-6 length
            ' 10 give 12000/4 + 10*4 = 3040.
            If Convert.ToInt16(channel_number_data_ts_row("data_value").ToString()) = "2" Then

                Dim channel_number_cl_item_val_row As DataRow = channel_num_data_ts_datatable.Rows.Cast(Of
                Object)().Where(Function(column) column("ts_nc_id") = "6").FirstOrDefault()

                Dim capture_length As Integer = Convert.ToInt16(channel_number_cl_item_val_row("data_value").ToString())
                Dim sample_frequency_factor As Integer =
                        Convert.ToInt32(jobj_results("captureData")("samp_freq_factor"))
                Dim c_length As Integer = capture_length * sample_frequency_factor

                Dim n_samples As Integer = num_samples
                ' The division yields a Double that is rounded back to Integer on assignment, so
                ' 12001/4 = 3000.25 becomes 3000.
                n_samples = num_samples / sample_frequency_factor
                n_samples = n_samples + c_length

                active_test_data.inrush.SampNum = n_samples
            Else
                ' Otherwise the sample count is just CaptureLength times the factor. With the
                ' default length of 15 and a factor of 4, this gives 60.
                Dim sample_frequency_factor As Integer = Convert.ToInt32(jobj_results("captureData")("samp_freq_factor"))
                Dim c_length As Integer = active_test_data.inrush.CaptureLength * sample_frequency_factor
                Dim n_samples As Integer = c_length
                active_test_data.inrush.SampNum = n_samples
            End If

        End If
        FillATDBasedOnTest(active_test_data)

        ' The lookup reads test type, section, asset UUID and org site from active_test_data.com,
        ' so it follows FillATDBasedOnTest, which receives the same object first. pdo_obj is typed
        ' Object, so this call is bound at run time.
        active_test_data.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(active_test_data.com.m_TestTypeId,
                                                                              active_test_data.com.m_BelmemexAssetSectionId,
                                                                              active_test_data.com.
                                                                              m_AssetUUID,
                                                                              active_test_data.com.
                                                                              m_AssetOrgSite)

        ' When a simulation CSV exists at this path, it replaces the captured raw data for the
        ' startup-style tests. The later branches point c_directory at their own file names.
        c_directory = "c:\misc\EAMData\INRUSH_SIM.csv"

        Select Case test_type_id
            Case BelmemexTestTypes.eInrush,
                BelmemexTestTypes.ePumpProblem,
                BelmemexTestTypes.eDragToMeasureStartupTime

                If File.Exists(c_directory) Then
                    setATDRawDataFromSCVFile(c_directory, test_type_id, active_test_data)
                Else
                    diagnostic_mode = False

                    ' Raw-waveform captures are unpacked using the unbalance-line-voltage power
                    ' layout. RMS captures make RawData refer to the same RMSData array rather
                    ' than a copy.
                    If active_test_data.inrush.CaptureType = eInRushCaptureType.RawData Then
                        RawDataFormatter.FomatPowerRawData(raw_test_dataset, active_test_data.inrush.RawData, BelmemexTestTypes.eUnbalanceLineVoltage)
                    Else
                        active_test_data.inrush.RawData = active_test_data.inrush.RMSData
                    End If

                End If

                ' Inrush uses the common default voltage factors with unity PT and CT ratios and
                ' zero offsets. No transformer ratio or offset correction is applied in this
                ' branch.
                active_test_data.inrush.VoltageScaleFactorA = active_test_data.com.defVSFactorA
                active_test_data.inrush.VoltageScaleFactorB = active_test_data.com.defVSFactorB
                active_test_data.inrush.VoltageScaleFactorC = active_test_data.com.defVSFactorC
                active_test_data.inrush.SampFreq = samp_freq
                Dim sample_frequency_factor As Integer = Convert.ToInt32(jobj_results("captureData")("samp_freq_factor"))

                active_test_data.inrush.SampFreqFactor = sample_frequency_factor
                active_test_data.inrush.PotentialTransformer = 1
                active_test_data.inrush.CurrentTransformer = 1
                active_test_data.inrush.Current_OffSet = 0.0
                active_test_data.inrush.Voltage_OffSet = 0.0
                active_test_data.inrush.CarrierFreq = carrier_freq

                ' The mode is set to ViewingData before the InRush calculation object is built
                ' from this ActiveTestData.
                active_test_data.com.m_Mode = Mode.ViewingData

                If create_csv = True Then
                    createDiagnosticModeCSV(active_test_data.inrush.RawData, 6, "INRUSH")
                End If
                Dim calculation As New calculations.InRush(ref_objs, active_test_data)
                ' Location is set to the folder of the running assembly, with the CodeBase URI
                ' turned into a local path, before CalcSpectrum runs.
                ref_objs.Location = Path.Combine(New Uri(Path.GetDirectoryName([Assembly].GetExecutingAssembly().CodeBase)).LocalPath)
                ' The spectrum is computed first, then defaults are applied, then the startup time
                ' is estimated from the same ActiveTestData. Save then persists the result through
                ' pdo_obj.
                calculation.CalcSpectrum(False, 0, True, scm_config_dataset, True)
                SetDefaultValues(active_test_data)
                calculation.calcEstimateStartUp(active_test_data)
                Dim save_inrush As New SaveInRushData(active_test_data)
                save_inrush.Save(True, pdo_obj)
                ' Null ordering-sequence rows are stripped from the template tables before the new
                ' test-setup row is added. The demodulation, eccentricity and rotor branches
                ' repeat this same order.
                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate)
                addATDTestTemplateNewTestSetupRow(active_test_data, asset_uuid, belmemex_section_id, scm_config_dataset, test_type_id, channel_items_datatable)

            Case BelmemexTestTypes.eDemodulation

                c_directory = "c:\misc\EAMData\DEMOD_SIM.csv"

                ' Any exception in the demodulation path is caught and discarded. A failure ends
                ' this branch silently, skipping the remaining calculation, save and template
                ' steps without telling the caller.
                Try

                    If File.Exists(c_directory) Then
                        setATDRawDataFromSCVFile(c_directory, test_type_id, active_test_data)
                    Else
                        diagnostic_mode = False
                    End If
                    ' The test is marked unsaved before recalculation, and Save later in this
                    ' branch persists it again.
                    active_test_data.com.m_IsTestSaved = False
                    RawDataFormatter.FomatCurrentRawData(raw_test_dataset, active_test_data.demod.rawData)
                    If create_csv = True Then
                        createDiagnosticModeCSV(active_test_data.demod.rawData, DataTypes.eDemodulation, "DEMOD")
                    End If
                    active_test_data.demod.SampNum = num_samples
                    active_test_data.demod.SampFreq = samp_freq
                    active_test_data.demod.CarrierFreq = carrier_freq
                    Dim sample_frequency_factor As Integer = Convert.ToInt32(jobj_results("captureData")("samp_freq_factor"))

                    active_test_data.demod.SampFreqFactor = sample_frequency_factor
                    active_test_data.com.defRawData = Nothing
                    ' A cloned copy of the capture as read is kept in defRawData, so the
                    ' demodulation calculations can work on adjusted samples and the original can
                    ' be restored afterwards.
                    active_test_data.com.defRawData = active_test_data.demod.rawData.Clone
                    Dim calculation As New calculations.Demod(ref_objs, active_test_data, charting_obj)
                    Dim adjrawData As Double() = Nothing

                    ' rawData is replaced by adjrawData below whether or not this call returns
                    ' True.
                    If RawDataAdjustment.EAMAdjustDemodCurrentDataSCM(active_test_data.demod.rawData.Clone, adjrawData, active_test_data.demod.CurrentScaleFactorA, active_test_data.demod.CurrentScaleFactorA, active_test_data.demod.CurrentScaleFactorA, active_test_data.demod.CurrentTransformer, 1, scm_config_dataset, active_test_data.com.m_BelmemexAssetSectionId, "15", 1, active_test_data.com.m_Mode) = True Then
                    End If

                    active_test_data.demod.rawData = Nothing
                    active_test_data.demod.rawData = adjrawData
                    ' Both spectrum passes run on the adjusted samples held in rawData at this
                    ' point.
                    calculation.runDemodSpectrumCalculations()
                    calculation.CalcSpectrum(False, True, pdo_obj)

                    '== return the raw data back to what was originally read in
                    active_test_data.demod.rawData = Nothing
                    ' Restoring from a clone leaves defRawData untouched, so Save below stores the
                    ' capture as read rather than the adjusted values.
                    active_test_data.demod.rawData = active_test_data.com.defRawData.Clone
                    SetDefaultValues(active_test_data)

                    Dim save_demod As New SaveDemodData(active_test_data)
                    save_demod.Save(True, pdo_obj)
                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate)
                    addATDTestTemplateNewTestSetupRow(active_test_data, asset_uuid, belmemex_section_id, scm_config_dataset, test_type_id, channel_items_datatable)
                Catch ex As Exception
                End Try

            Case BelmemexTestTypes.eEccentricity

                ' Eccentricity has no simulation-file path here, so its samples come from the raw
                ' test dataset.
                RawDataFormatter.FomatCurrentRawData(raw_test_dataset, active_test_data.eccen.rawData)
                active_test_data.eccen.SampNum = num_samples
                active_test_data.eccen.SampFreq = samp_freq
                active_test_data.eccen.CarrierFreq = carrier_freq

                If create_csv = True Then
                    createDiagnosticModeCSV(active_test_data.eccen.rawData, 3, "ECCEN")
                End If
                active_test_data.com.defRawData = Nothing
                ' With this backup, whatever CalcSpectrum leaves in rawData is replaced by the
                ' original capture before SetDefaultValues and Save run.
                active_test_data.com.defRawData = active_test_data.eccen.rawData.Clone
                Dim calculation As New calculations.Eccen(ref_objs, active_test_data)
                calculation.CalcSpectrum(False, False, True, True, scm_config_dataset)

                '== return the raw data back to what was originally read in
                active_test_data.eccen.rawData = Nothing
                active_test_data.eccen.rawData = active_test_data.com.defRawData.Clone
                SetDefaultValues(active_test_data)

                Dim save_eccen As New SaveEccentricityData(active_test_data)
                save_eccen.Save(True, pdo_obj)
                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate)
                addATDTestTemplateNewTestSetupRow(active_test_data, asset_uuid, belmemex_section_id, scm_config_dataset, test_type_id, channel_items_datatable)

            Case BelmemexTestTypes.eMotorElectrical,
                 BelmemexTestTypes.eRotorEvaluation

                c_directory = "c:\misc\EAMData\ROTOREVAL_SIM.csv"

                ' rawData is cleared first so it holds only the array loaded next, from the
                ' simulation file or from the dataset.
                active_test_data.RotEval.rawData = Nothing

                If File.Exists(c_directory) Then
                    setATDRawDataFromSCVFile(c_directory, test_type_id, active_test_data)
                Else
                    RawDataFormatter.FomatCurrentRawData(raw_test_dataset, active_test_data.RotEval.rawData)
                End If
                ' This fixed current offset of 2.0 is passed into the adjustment call below,
                ' together with the section and test type.
                active_test_data.RotEval.Current_OffSet = 2.0F
                active_test_data.RotEval.SampNum = num_samples
                active_test_data.RotEval.SampFreq = samp_freq
                active_test_data.RotEval.CarrierFreq = carrier_freq
                If create_csv = True Then
                    createDiagnosticModeCSV(active_test_data.RotEval.rawData, DataTypes.eEccentricity, "RotorEval")
                End If
                active_test_data.com.defRawData = Nothing
                active_test_data.com.defRawData = active_test_data.RotEval.rawData.Clone

                ' The adjustment works on a clone so rawData stays as read. The scaled samples are
                ' written into m_AdjustedRawData.
                Dim tempRotEvalRawData() As Integer = active_test_data.RotEval.rawData.Clone

                ' The rotor calculation, restore and save run only when the adjustment returns
                ' True. The template cleanup and setup row after this block run either way.
                If RawDataAdjustment.EAMAdjustCurrentDataSCM(tempRotEvalRawData, active_test_data.RotEval.m_AdjustedRawData, active_test_data.RotEval.CurrentScaleFactorA, active_test_data.RotEval.CurrentScaleFactorB, active_test_data.RotEval.CurrentScaleFactorC, active_test_data.RotEval.CurrentTransformer, active_test_data.RotEval.Current_OffSet, scm_config_dataset, belmemex_section_id, test_type_id, 1, active_test_data.com.m_Mode) = True Then
                    Dim calculation As New calculations.RotEval(ref_objs, active_test_data)
                    calculation.CalculateRotEval(False)

                    '== return the raw data back to what was originally read in
                    active_test_data.RotEval.rawData = Nothing
                    active_test_data.RotEval.rawData = active_test_data.com.defRawData.Clone
                    '== return power freq amp from current to front end spectra
                    If active_test_data.RotEval.Speed > 0 And active_test_data.RotEval.Speed_lc_status = 0 Then
                        ' The power-frequency amplitude step runs only when a speed was found
                        ' (Speed > 0) and Speed_lc_status is 0.
                        PFAmp(active_test_data)
                    End If
                    SetDefaultValues(active_test_data)

                    Dim save_rotor_eval As New SaveRotorEvaluationData(active_test_data)
                    save_rotor_eval.Save(True, pdo_obj)

                End If

                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate)
                addATDTestTemplateNewTestSetupRow(active_test_data, asset_uuid, belmemex_section_id, scm_config_dataset, test_type_id, channel_items_datatable)
            Case BelmemexTestTypes.eUnbalanceLineVoltage,
                 BelmemexTestTypes.eBothUnbalance,
                 BelmemexTestTypes.eDriveInputPower

                c_directory = "c:\misc\EAMData\POWER_SIM.csv"
                ' RawData is cleared so that only the simulation file or the dataset supplies the
                ' power samples.
                active_test_data.power.RawData = Nothing
                If File.Exists(c_directory) Then
                    setATDRawDataFromSCVFile(c_directory, test_type_id, active_test_data)
                Else
                    RawDataFormatter.FomatPowerRawData(raw_test_dataset, active_test_data.power.RawData, test_type_id)
                End If
                active_test_data.power.Current_OffSet = 0.0F
                active_test_data.power.Voltage_OffSet = 0.0F
                Dim tempPowerRawData() As Integer = active_test_data.power.RawData.Clone
                ' The adjustment runs in AcquiringData mode with zero offsets. The power
                ' calculation, its adjusted CSV and the sample metadata are set only when it
                ' returns True.
                If RawDataAdjustment.EAMAdjustPowerDataSCM(tempPowerRawData, active_test_data.power.m_AdjustedRawData, active_test_data.power.VoltageScaleFactorA, active_test_data.power.VoltageScaleFactorB, active_test_data.power.VoltageScaleFactorC, active_test_data.power.CurrentScaleFactorA, active_test_data.power.CurrentScaleFactorB, active_test_data.power.CurrentScaleFactorC, active_test_data.power.CurrentTransformer, active_test_data.power.PotentialTransformer, active_test_data.power.Current_OffSet, active_test_data.power.Voltage_OffSet, scm_config_dataset, belmemex_section_id, test_type_id,
                                                          1, (Mode.AcquiringData), active_test_data) = True Then
                    Dim calculation As New calculations.Power(ref_objs, active_test_data)
                    ' This adjusted CSV is written whenever the adjustment succeeds, independent
                    ' of create_csv.
                    createAdjustedDiagnosticModeCSV(active_test_data.power.m_AdjustedRawData, DataTypes.einrushstaticcapture, "ADJUSTED_POWER")
                    active_test_data.power.SampNum = num_samples
                    active_test_data.power.SampFreq = samp_freq
                    active_test_data.power.CarrierFreq = carrier_freq
                    active_test_data.power.BelmemexTechTypeId = BelmemexTechnologyTypes.eElectricalThreePhase
                    calculation.Calc_PowerResults(, cost_analysis_object)
                End If
                Dim push_rows As Integer = active_test_data.power.RawData.Length
                ' RawData is read as interleaved groups of six values and split into six parallel
                ' arrays by position in each group. For example, 60 values give (61/6) - 1 = 9.17,
                ' rounded to 9, so each array has 10 elements (0 to 9) and the loop reads indices
                ' 0 to 59.
                Dim array_size As Integer = ((((push_rows + 1) / 6) - 1))
                Dim T(array_size) As Single
                Dim VAR(array_size) As Single
                Dim RPM(array_size) As Single
                Dim lc_speed(array_size) As Single
                Dim pk_tq(array_size) As Single
                Dim vt_tq(array_size) As Single

                For i = 0 To array_size
                    T(i) = active_test_data.power.RawData((i * 6) + 0)
                    VAR(i) = active_test_data.power.RawData((i * 6) + 1)
                    RPM(i) = active_test_data.power.RawData((i * 6) + 2)
                    lc_speed(i) = active_test_data.power.RawData((i * 6) + 3)
                    pk_tq(i) = active_test_data.power.RawData((i * 6) + 4)
                    vt_tq(i) = active_test_data.power.RawData((i * 6) + 5)
                Next

                ' The template is fetched again only if the earlier lookup left it Nothing.
                If active_test_data.com.m_TestDataTemplate Is Nothing Then

                    active_test_data.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(active_test_data.com.m_TestTypeId, active_test_data.com.m_BelmemexAssetSectionId, active_test_data.com.m_AssetUUID, active_test_data.com.
                        m_AssetOrgSite)
                End If
                ' Unlike the other branches, power has no Save call. The template is filled
                ' directly in order: setup row, event data, event numeric data, dynamic arrays,
                ' then scalars. The dynamic arrays are written whether or not the adjustment
                ' succeeded.
                addATDTestTemplateNewTestSetupRow(active_test_data, asset_uuid, belmemex_section_id, scm_config_dataset, test_type_id, channel_items_datatable)
                TestDataFiller.FillTestEventData(active_test_data.com.m_TestDataTemplate, active_test_data.com)
                Dim savepower_obj As New SavePowerData(active_test_data)
                savepower_obj.FillPowerTestEventNumData(active_test_data.com.m_TestDataTemplate, active_test_data.com.
                    m_GMTTestDateTime, active_test_data.com.
                    m_AssetUUID, active_test_data.com.
                    m_AssetOrgSite)
                ' eUnbalanceLineVoltage and eBothUnbalance share the standard dynamic layout,
                ' while eDriveInputPower uses the drive-input variant.
                If test_type_id = BelmemexTestTypes.eUnbalanceLineVoltage Or test_type_id = BelmemexTestTypes.eBothUnbalance Then
                    savepower_obj.FillPowerDynamicData(active_test_data.com.m_TestDataTemplate, T, VAR, RPM, lc_speed, pk_tq, vt_tq)
                ElseIf test_type_id = BelmemexTestTypes.eDriveInputPower Then
                    savepower_obj.FillPowerDynamicData_DriveInput(active_test_data.com.m_TestDataTemplate, T, VAR, RPM, lc_speed, pk_tq, vt_tq)
                End If
                savepower_obj.FillPowerScalarData(active_test_data.com.m_TestDataTemplate)
                ' Raw-data cells holding Single arrays are converted to IEEE bytes and written
                ' back into the same column as a Base64 string. DBNull cells, detected by their
                ' type name, are left unchanged.
                If Not active_test_data.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data") Is Nothing Then
                    For Each row As Object In active_test_data.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data").Rows
                        If (row.Item("raw_data").GetType().ToString().ToLower() <> "system.dbnull") Then
                            Dim data_arr() As Single = row.Item("raw_data")

                            Dim bytes As Byte() = Nothing
                            Global.belmemex.util.General.IEEEtoBinary(data_arr, bytes)
                            Dim encoded As String = Convert.ToBase64String(bytes)

                            row.Item("raw_data") = encoded

                        End If
                    Next

                End If
                ' Null ordering-sequence rows are removed last, after the Base64 conversion, so
                ' the cleanup sees the final template contents.
                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate)
        End Select
    End Sub


End Class
