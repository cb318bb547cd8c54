' Turns raw instrument data into test results for the EmaxCalculations class. A private reader
' loads comma-separated sample files into flat integer arrays and stores them on an ActiveTestData
' according to the test type. A companion method appends a test-setup row to that object's data
' template. Shared calculation routines derive RMS startup series, mean and deviation,
' eccentricity sideband amplitudes, efficiency, demod noise averages, pole count and synchronous
' speed. Most of them report their outcome through LogCalculation, which writes only in offline
' mode, using the mode given by the caller or taken from ActiveTestData.com.m_Mode.
Imports ZenroLin.belmemex.emax

Partial Public Class EmaxCalculations
    Implements ICloneable

    ''' <summary>
    ''' Reads a CSV whose first line is a header and flattens the remaining rows into one Integer
    ''' array in row order. Field k of data row r lands at index r*width+k, where width is 6, 3 or 1
    ''' depending on the test type. A missing file leaves everything untouched, and a test type
    ''' outside the listed cases reads the header only and stores nothing. A field that
    ''' Convert.ToInt32 cannot parse, or a row shorter than the expected width, throws out of the
    ''' method.
    ''' </summary>
    Private Sub setATDRawDataFromSCVFile(csv_file_path As String, test_type_id As Integer, ByRef active_test_data As ActiveTestData, Optional ByRef return_raw_array() As Integer = Nothing)
        If IO.File.Exists(csv_file_path) = True Then
            Dim temp_array() As Integer = Nothing
            Dim temp_list As New List(Of Integer)
            Using FileReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(csv_file_path)
            FileReader.Delimiters = New String() {","}
            FileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            ' The header line is read and discarded so the data loops start at the first sample
            ' row.
            Dim header As String = FileReader.ReadLine()
            Select Case test_type_id
                ' In-rush data is handed back only through return_raw_array; active_test_data is
                ' not changed in this branch.
                Case ZenroLin.belmemex.emax.TestTypes.INRUSH
                    '// #1. The plot wave data
                    Dim plot_wave_line_array As String()
                    While Not FileReader.EndOfData
                        plot_wave_line_array = FileReader.ReadFields()
                        ' Six columns per row: two rows give 12 values, with the second row's
                        ' first column at index 6.
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(0)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(1)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(2)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(3)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(4)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(5)))
                    End While
                    '//Size the temp_array
                    ReDim temp_array(0 To temp_list.Count - 1)
                    For i = 0 To temp_list.Count - 1
                        temp_array(i) = temp_list(i)
                    Next
                    '// possibly return #1
                    return_raw_array = temp_array
                ' These four test types share the six-column layout and all store into
                ' power.RawData.
                Case ZenroLin.belmemex.emax.TestTypes.SWEDCIR, ZenroLin.belmemex.emax.TestTypes.COGGINGTORQUE, ZenroLin.belmemex.emax.TestTypes.TRANSIENT, ZenroLin.belmemex.emax.TestTypes.ACTIVETEST
                    '// #1. The plot wave data
                    Dim plot_wave_line_array As String()
                    While Not FileReader.EndOfData
                        plot_wave_line_array = FileReader.ReadFields()
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(0)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(1)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(2)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(3)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(4)))
                        temp_list.Add(Convert.ToInt32(plot_wave_line_array(5)))
                    End While
                    '//Size the temp_array
                    ReDim temp_array(0 To temp_list.Count - 1)
                    For i = 0 To temp_list.Count - 1
                        temp_array(i) = temp_list(i)
                    Next
                    '// this will populate ActiveTestData
                    active_test_data.power.RawData = temp_array
                ' Rotation data has three columns per row and is stored in RotEval.rawData.
                Case ZenroLin.belmemex.emax.TestTypes.ROV
                    '// #1. The plot wave data
                    Dim data_array As String()
                    While Not FileReader.EndOfData
                        data_array = FileReader.ReadFields()
                        temp_list.Add(Convert.ToInt32(data_array(0)))
                        temp_list.Add(Convert.ToInt32(data_array(1)))
                        temp_list.Add(Convert.ToInt32(data_array(2)))
                    End While

                    '//Size the temp_array
                    ReDim temp_array(0 To temp_list.Count - 1)
                    For i = 0 To temp_list.Count - 1
                        temp_array(i) = temp_list(i)
                    Next

                    '// this will populate ActiveTestData
                    active_test_data.RotEval.rawData = temp_array
                ' Demod files are read as a single column; any extra fields in a row are ignored.
                Case ZenroLin.belmemex.emax.TestTypes.DEMOD
                    '// #1.
                    Dim data_array As String()
                    While Not FileReader.EndOfData
                        data_array = FileReader.ReadFields()
                        temp_list.Add(Convert.ToInt32(data_array(0)))
                    End While

                    '//Size the temp_array
                    ReDim temp_array(0 To temp_list.Count - 1)
                    For i = 0 To temp_list.Count - 1
                        temp_array(i) = temp_list(i)
                    Next

                    '// this will populate ActiveTestData
                    active_test_data.demod.rawData = temp_array
            End Select
            End Using
        End If
    End Sub
    ''' <param name="active_test_data">The active_test_data object that is to be filled in</param>
    ''' <param name="asset_uuid">Asset universal id inherited from the test_event</param>
    ''' <param name="belmemex_section_id">The belmemex section id, here there should be production value if production mode or offline value if offline mode</param>
    ''' <param name="scm_config_dataset">The configured dataset</param>
    ''' <param name="test_type_id">Test type id inherited from the test_event</param>
    ''' <param name="channel_items_datatable">The parsed datatable from the csv header file inherited from belmemex_asset_config_belmemex_section_channel tables</param>
    Private Sub addATDTestTemplateNewTestSetupRow(ByRef active_test_data As ActiveTestData, asset_uuid As String, belmemex_section_id As Integer, scm_config_dataset As DataSet, test_type_id As Integer, channel_items_datatable As DataTable)

        ' Builds one row for the template's belmemex_test_event_channel_test_setup table, stamped
        ' with the current local time and the serialized config. The audit columns are copied from
        ' the first channel row, so channel_items_datatable must hold at least one row. After the
        ' row is added, FillGMTEvent runs on the same template.
        Dim testsetup_row As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

        testsetup_row("asset_uuid") = asset_uuid
        testsetup_row("belmemex_as_sect_id") = belmemex_section_id '// '-- This depends on whether we are in dev then belmemex_as_sect_id is 5 (offline) if we are in 30min then belmemex_as_sect_id is 3 (production)
        ' GetXml serializes the whole configuration dataset into the single data_value column.
        testsetup_row("data_value") = scm_config_dataset.GetXml().ToString() '-- This  is the config data set (XML)
        testsetup_row("gmt_last_updated") = DateTime.Now
        testsetup_row("test_type_id") = test_type_id '// -- This  is the same id as the tes event row
        testsetup_row("last_upd_db_site") = channel_items_datatable.Rows(0)("last_upd_db_site")
        testsetup_row("last_upd_db_id") = channel_items_datatable.Rows(0)("last_upd_db_id")
        testsetup_row("rstat_type_code") = channel_items_datatable.Rows(0)("rstat_type_code")
        ' If the channel table lacks lc_isPending, or reading it throws, the row falls back to "0"
        ' instead of failing.
        Try
            testsetup_row("lc_isPending") = channel_items_datatable.Rows(0)("lc_isPending")
        Catch ex As Exception
            testsetup_row("lc_isPending") = "0"
        End Try

        active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(testsetup_row)
        ' Runs only after the new row is in the table, so the filler sees it.
        TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)

    End Sub

    ''' <summary>LogCalculation</summary>
    ''' <remarks>datamode represents the calculation mode: Online, Offline, Simulator</remarks>
    Public Shared Sub LogCalculation(ByRef function_name As String, incoming_value As String, Optional data_mode As Mode = Mode.PRODUCTION)
        ' Writes one "Calculation" log node holding the test name, type, function name and value.
        ' It does so only when data_mode is OFFLINE, a UI exists, UI.isMSeries is True and
        ' ReleaseStatus is False; in every other case nothing is written. The default PRODUCTION
        ' mode therefore suppresses logging for callers that omit the mode. Errors are reported
        ' through Debug and never reach the caller.
        Try
            If data_mode = Mode.OFFLINE Then
                If UI IsNot Nothing Then
                    If UI.isMSeries = True And Not ReleaseStatus Then
                        OnLine.StartLogNode("Calculation")
                        OnLine.LogData("TestName", OnLine.TestName)
                        OnLine.LogData("TypeName", "EmaxCalculations")
                        OnLine.LogData("FunctionName", function_name)
                        OnLine.LogData("Value", incoming_value)
                        OnLine.FinishLogNode("Calculation")
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.Warning("Eerror in the LogCalculation:")
            Debug.DisplayError(ex, "")
            ' Tries to close the node opened before the failure, so later Calculation nodes are
            ' not nested inside it.
            Try
                OnLine.FinishLogNode("Calculation")
            Catch ex1 As Exception
                Debug.Warning("Failed to close the FinishLogNode")
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean and Double overloads convert the value with ToString and forward it to the
    ''' String version with the same mode.
    ''' </summary>
    Public Shared Sub LogCalculation(ByRef function_name As String, incoming_value As Boolean, Optional data_mode As Mode = Mode.PRODUCTION)
        LogCalculation(function_name, incoming_value.ToString, data_mode)
    End Sub

    Public Shared Sub LogCalculation(ByRef function_name As String, incoming_value As Double, Optional data_mode As Mode = Mode.PRODUCTION)
        LogCalculation(function_name, incoming_value.ToString, data_mode)
    End Sub

#Region "Startup Function"
    ''' <summary>
    '''   Calculates the startup suite of data
    ''' </summary>
    Public Shared Function Startup(active_test_data As ActiveTestData, ByRef raw_data_array() As Integer, ByVal samp_num As Long, ByVal carrier_freq As Single, ByVal samp_freq_factor As Integer, ByVal cal_val_used As Single, ByVal ct_scale As Single, ByRef in_rush_data_array() As Double, ByRef current_offset As Single, Optional power_type As Short = ZenroLin.belmemex.emax.Constants.PowerWave.THREE_PHASE_AMPS) As Boolean
        ' For each of samp_num output samples, takes the next samp_freq_factor consecutive raw
        ' values, scales them, and stores their RMS from MfcLibrary.CalcRMS in in_rush_data_array,
        ' which is resized to samp_num. raw_data_array therefore needs at least
        ' samp_num*samp_freq_factor entries, or an index exception is thrown. The function returns
        ' True once the loop completes, and that result is also logged under the active test
        ' data's mode.
        Dim e_error As Boolean = False

        Dim ui_ref As Object = active_test_data.GetUIRef
        Dim sample As Long
        Dim cutdown_param As Long
        Dim i, Phase_file_no As Long
        ReDim in_rush_data_array(0 To samp_num - 1)

        Dim temp_reader(0 To samp_freq_factor - 1) As Double
        Dim phase_files_being_read As Integer = 1
        Dim array_index As Integer

        For sample = 0 To samp_num - 1
            For cutdown_param = 0 To samp_freq_factor - 1
                array_index = (phase_files_being_read * samp_freq_factor) * sample + (cutdown_param * phase_files_being_read + Phase_file_no)
                ' Reads consecutive blocks: with samp_freq_factor 4, sample 2 and cutdown_param 1
                ' read raw index 9.
                array_index = samp_freq_factor * sample + cutdown_param
                ' Scaling is (raw + current_offset) * ct_scale / cal_val_used; raw 100, offset 10,
                ' ct_scale 2 and cal 50 give 4 + 0.4 = 4.4. A zero calibration value skips both
                ' scaling and offset and uses the raw value as is.
                If cal_val_used <> 0 Then
                    temp_reader(cutdown_param) = ((raw_data_array(array_index) * ct_scale) / cal_val_used) + (current_offset * ct_scale / cal_val_used)
                Else
                    temp_reader(cutdown_param) = (raw_data_array(array_index))
                End If
            Next 'cutdown_param
            in_rush_data_array(sample) = MfcLibrary.CalcRMS(temp_reader, samp_freq_factor)
        Next 'sample

        e_error = True
        LogCalculation("CalcStartup", e_error, active_test_data.com.m_Mode)
        Return e_error

    End Function
    ''' <summary>
    '''   Calculates the startup suite of data
    ''' </summary>
    Public Shared Function StartupDOUBLE(active_test_data As ActiveTestData, ByRef raw_data_array() As Double, ByVal samp_num As Long, ByVal carrier_freq As Single, ByVal samp_freq_factor As Integer, ByVal cal_val_used As Single, ByVal ct_scale As Single, ByRef in_rush_data_array() As Double, ByRef current_offset As Single, Optional power_type As Short = ZenroLin.belmemex.emax.Constants.PowerWave.THREE_PHASE_AMPS) As Boolean
        ' Same block-RMS calculation as Startup but over a Double raw array, so fractional raw
        ' samples keep their precision before scaling.
        Dim e_error As Boolean = False

        Dim ui_ref As Object = active_test_data.GetUIRef
        Dim sample As Long
        Dim cutdown_param As Long
        Dim i, Phase_file_no As Long
        ReDim in_rush_data_array(0 To samp_num - 1)

        Dim temp_reader(0 To samp_freq_factor - 1) As Double
        Dim phase_files_being_read As Integer = 1
        Dim array_index As Integer

        For sample = 0 To samp_num - 1
            For cutdown_param = 0 To samp_freq_factor - 1
                array_index = (phase_files_being_read * samp_freq_factor) * sample + (cutdown_param * phase_files_being_read + Phase_file_no)
                array_index = samp_freq_factor * sample + cutdown_param
                If cal_val_used <> 0 Then
                    temp_reader(cutdown_param) = ((raw_data_array(array_index) * ct_scale) / cal_val_used) + (current_offset * ct_scale / cal_val_used)
                Else
                    temp_reader(cutdown_param) = (raw_data_array(array_index))
                End If
            Next 'cutdown_param
            in_rush_data_array(sample) = MfcLibrary.CalcRMS(temp_reader, samp_freq_factor)
        Next 'sample

        e_error = True
        LogCalculation("CalcStartup", e_error, active_test_data.com.m_Mode)
        Return e_error
    End Function
#End Region

    ''' <summary>
    '''   Calculates the standard deviation
    ''' </summary>
    Public Shared Sub StandardDeviation(ByVal adjusted_raw_data As Object, ByRef mean_figure As Single, ByRef std_figure As Single, Optional ByRef max_value As Double = 0, Optional ByRef min_value As Double = 0)

        ' Computes mean, population standard deviation, largest and smallest value in one pass
        ' over any array passed as Object and accessed late bound. std_figure stays -99999 unless
        ' at least two values are present. An empty array leaves the mean at 0 and both extremes
        ' at 0.
        Dim value_count As Long = 0
        Dim sum As Double = 0
        Dim sum_sq As Double = 0
        Dim index As Integer
        Dim max_val As Double = 0
        Dim min_val As Double = 0

        mean_figure = 0
        std_figure = -99999

        For index = 0 To UBound(adjusted_raw_data)
            ' min_val follows the largest value seen and max_val the smallest; the assignments at
            ' the end swap them, so max_value receives the largest.
            If index = 0 Or min_val < adjusted_raw_data(index) Then
                min_val = adjusted_raw_data(index)
            End If
            If index = 0 Or max_val > adjusted_raw_data(index) Then
                max_val = adjusted_raw_data(index)
            End If
            value_count = value_count + 1
            sum = sum + adjusted_raw_data(index)
            sum_sq = sum_sq + (adjusted_raw_data(index) ^ 2)
        Next

        If value_count > 0 Then
            mean_figure = sum / value_count
            If value_count > 1 Then
                ' Uses sqrt(|n*Σx² − (Σx)²| / n²). For 2,4,4,4,5,5,7,9 this is sqrt((8*232 −
                ' 40²)/64) = sqrt(4) = 2, with mean 5. Abs keeps rounding error from producing a
                ' negative under the root.
                std_figure = Math.Sqrt(Math.Abs(value_count * sum_sq - Math.Pow(sum, 2)) / Math.Pow(value_count, 2))
            End If
        End If

        max_value = min_val
        min_value = max_val

    End Sub

    ''' <summary>
    '''   Checks for eccen peaks and sets the appropriate values
    ''' </summary>
    Public Shared Function EccenPeaks(ByRef active_test_data As ActiveTestData) As Boolean
        ' Locates the eccentricity frequency and four sidebands at EccenFreq ∓3 and ∓1 times
        ' MaxAmpFreq1 in m_xPointData. For each it stores the frequency, its nearest point index
        ' and the amplitude. EccenFreq 120 with MaxAmpFreq1 30 gives sidebands at 30, 90, 150 and
        ' 210. The function returns True on success; on error it logs False and rethrows.
        Dim e_error As Boolean = False
        Dim data_point_to_use As Long
        Try
            '// find the point that is closest to the EccenFreq and assign it to the Spec.EccenFreq_point
            active_test_data.eccen.Spec.EccenFreq_point = ChartDataPoints.FindPoint(active_test_data.eccen.m_xPointData, active_test_data.eccen.EccenFreq, active_test_data.com.m_Mode)

            active_test_data.eccen.Peak1_NegThirdFreq = active_test_data.eccen.EccenFreq - (3 * active_test_data.eccen.MaxAmpFreq1)
            active_test_data.eccen.Spec.NegThirdAmp_Point = ChartDataPoints.FindPoint(active_test_data.eccen.m_xPointData, active_test_data.eccen.Peak1_NegThirdFreq, active_test_data.com.m_Mode)
            ' Row 1 of m_xPointData holds the amplitudes, indexed by the point that FindPoint
            ' returned.
            active_test_data.eccen.Peak1_NegThirdAmp = active_test_data.eccen.m_xPointData(1, active_test_data.eccen.Spec.NegThirdAmp_Point)

            active_test_data.eccen.Peak2_NegFirstFreq = active_test_data.eccen.EccenFreq - (1 * active_test_data.eccen.MaxAmpFreq1)
            active_test_data.eccen.Spec.NegFirstAmp_Point = ChartDataPoints.FindPoint(active_test_data.eccen.m_xPointData, active_test_data.eccen.Peak2_NegFirstFreq, active_test_data.com.m_Mode)
            active_test_data.eccen.Peak2_NegFirstAmp = active_test_data.eccen.m_xPointData(1, active_test_data.eccen.Spec.NegFirstAmp_Point)

            active_test_data.eccen.Peak3_PosFirstFreq = active_test_data.eccen.EccenFreq + (1 * active_test_data.eccen.MaxAmpFreq1)
            active_test_data.eccen.Spec.PosFirstAmp_Point = ChartDataPoints.FindPoint(active_test_data.eccen.m_xPointData, active_test_data.eccen.Peak3_PosFirstFreq, active_test_data.com.m_Mode)
            active_test_data.eccen.Peak3_PosFirstAmp = active_test_data.eccen.m_xPointData(1, active_test_data.eccen.Spec.PosFirstAmp_Point)

            active_test_data.eccen.Peak4_PosThirdFreq = active_test_data.eccen.EccenFreq + (3 * active_test_data.eccen.MaxAmpFreq1)
            active_test_data.eccen.Spec.PosThirdAmp_Point = ChartDataPoints.FindPoint(active_test_data.eccen.m_xPointData, active_test_data.eccen.Peak4_PosThirdFreq, active_test_data.com.m_Mode)
            active_test_data.eccen.Peak4_PosThirdAmp = active_test_data.eccen.m_xPointData(1, active_test_data.eccen.Spec.PosThirdAmp_Point)

            e_error = True
            LogCalculation("CalcEccenPeaks", e_error, active_test_data.com.m_Mode)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            e_error = False
            LogCalculation("CalcEccenPeaks", e_error, active_test_data.com.m_Mode)
            Throw ex
        End Try
        Return e_error
    End Function

    ''' <summary>
    '''   Calculates the efficiency
    ''' </summary>
    Public Shared Function Efficiency(cls_var_type As ZenroLin.belmemex.emax.ClsVariableType, Optional data_mode As Mode = Mode.PRODUCTION) As Double
        ' Estimates efficiency from nameplate and measured values. An NPPF below zero returns 0
        ' immediately, and a zero nameplate product leaves the result at 0.
        Try
            Dim eff_value As Double = 0
            Dim apparent_power As Double = 0
            Dim eff_power_input As Double '// in VA
            Dim a As Double
            Dim b As Double
            Dim c As Double

            If cls_var_type.NPPF < 0 Then
                Return 0
            End If

            ' Nameplate input power from line voltage, full-load amps, power factor and √3; a
            ' negative product is made positive below.
            apparent_power = cls_var_type.NPVLT * cls_var_type.NPFLA * cls_var_type.NPPF * Math.Sqrt(3)

            If apparent_power <> 0 Then
                If apparent_power < 0 Then apparent_power = -apparent_power
                a = Math.Log(apparent_power / 5)
                ' b and c define a straight line through (a, 0.1a) and (apparent_power,
                ' NPHP*745.56). b*apparent_power + c equals the rated output exactly, so at
                ' nameplate load the input maps to the rated output.
                b = ((cls_var_type.NPHP * 745.56) - (0.1 * a)) / (apparent_power - a)
                c = (cls_var_type.NPHP * 745.56) - (b * apparent_power)
                eff_power_input = (b * (cls_var_type.CurrentTotRMSavg_44 * cls_var_type.PF_PhaseAverage_72 * cls_var_type.VoltLtLTotRMSavg_102 * Math.Sqrt(3))) + c
                ' Efficiency is the line's value at the measured power divided by that measured
                ' power; results outside 0..100 are reported as 0.
                eff_value = eff_power_input / (cls_var_type.CurrentTotRMSavg_44 * cls_var_type.PF_PhaseAverage_72 * cls_var_type.VoltLtLTotRMSavg_102 * Math.Sqrt(3))
                If eff_value < 0 Or eff_value > 100 Then
                    eff_value = 0
                End If
            End If

            LogCalculation("CalcEfficiency", eff_value, data_mode)

            Return eff_value
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            LogCalculation("CalcEfficiency", Efficiency, data_mode)
            Throw ex
        End Try
    End Function

    ''' <summary>
    '''   Calculates the efficiency
    ''' </summary>
    Public Shared Function Efficiency(active_test_data As ActiveTestData, ByRef ui_ref As Object, Optional data_mode As Mode = Mode.PRODUCTION) As Double
        ' Delegates to the late-bound "costanalysis" component obtained from ui_ref. It passes
        ' nameplate frequency, speed and efficiency, the estimated speed, the nameplate voltage
        ' and the measured line voltage. A zero nameplate efficiency yields 0 without calling the
        ' component, and results outside 0..100 become 0. Errors are logged and rethrown.
        Dim eff_value As Double

        Try
            eff_value = 0
            Dim cost_analysis_obj As Object = ui_ref.getComponentRef("costanalysis")
            If active_test_data.com.m_NPEFF = 0 Then
                eff_value = 0
            Else
                eff_value = cost_analysis_obj.CalculateEfficiency(active_test_data.com.m_NPFrequency, active_test_data.com.m_NPSpeed, active_test_data.power.EstimatedSpeed, active_test_data.com.m_NPEFF, active_test_data.com.m_NPVLT, active_test_data.com.vType.VoltLtLTotRMSavg_102)
                If eff_value < 0 Or eff_value > 100 Then
                    eff_value = 0
                End If
            End If
            Efficiency = eff_value
            LogCalculation("CalcEfficiency", Efficiency, data_mode)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            LogCalculation("CalcEfficiency", Efficiency, data_mode)
            Throw ex
        End Try

        Return Efficiency
    End Function

    ''' <summary>
    ''' Same as the ui_ref overload of Efficiency, except the cost analysis object is passed in
    ''' directly instead of being looked up by name.
    ''' </summary>
    Public Shared Function EAMEfficiency(active_test_data As ActiveTestData, ByRef cost_analysis_obj As Object, Optional data_mode As Mode = Mode.PRODUCTION) As Double
        Dim efficiency As Double

        Try
            efficiency = 0
            If active_test_data.com.m_NPEFF = 0 Then
                efficiency = 0
            Else
                efficiency = cost_analysis_obj.CalculateEfficiency(active_test_data.com.m_NPFrequency, active_test_data.com.m_NPSpeed, active_test_data.power.EstimatedSpeed, active_test_data.com.m_NPEFF, active_test_data.com.m_NPVLT, active_test_data.com.vType.VoltLtLTotRMSavg_102)
                If efficiency < 0 Or efficiency > 100 Then
                    efficiency = 0
                End If
            End If
            EAMEfficiency = efficiency
            LogCalculation("CalcEfficiency", EAMEfficiency, data_mode)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            LogCalculation("CalcEfficiency", EAMEfficiency, data_mode)
            Throw ex
        End Try

        Return EAMEfficiency
    End Function

    ''' <summary>
    '''   Calculates the noise level average
    ''' </summary>
    Public Function NoiseLvlAverage(active_test_data As ActiveTestData, ByVal start_freq As Double, ByVal end_freq As Double, ByRef fp_noise_peak As Double) As Single
        ' Averages demod amplitudes between start_freq and end_freq, swapping them if reversed,
        ' and returns the largest amplitude found through fp_noise_peak. Values are in dB when the
        ' plot mode is DB_UNIT, otherwise as stored. If no point falls inside the range, the
        ' function returns 0.
        Dim demod_data() As Single
        demod_data = active_test_data.demod.DemodData
        Dim plot_mode As Short = active_test_data.demod.Spec.PlotMode
        Dim series_indexer As Long
        Dim total_num_samp As Long
        Dim samp_freq As Double
        Dim temp_start_freq As Double
        Dim point As Long
        Dim current_point_freq As Double
        Dim current_amp As Single
        Dim temp_sum As Single
        Dim noise_sum As Single
        Dim num_points_added As Single

        ' GetUpperBound gives the last index, not the count, and the frequency step below is
        ' derived from it.
        total_num_samp = demod_data.GetUpperBound(0)

        If end_freq < start_freq Then
            temp_start_freq = end_freq
            end_freq = start_freq
            start_freq = temp_start_freq
        End If

        If start_freq < 0 Then
            start_freq = 1
        End If

        ' Frequency per point: SampFreq 1000, SampFreqFactor 4 and an upper bound of 250 give
        ' (1000/2)/500 = 1 Hz per point.
        samp_freq = (active_test_data.demod.SampFreq / (active_test_data.demod.SampFreqFactor / 2)) / (total_num_samp * 2)
        ' Starts one point below the estimate, then the loop advances to the first point whose
        ' frequency exceeds start_freq. With 1 Hz points and a start of 10, it begins at 9 and
        ' stops at 11.
        point = start_freq / samp_freq - 1
        If point < 0 Then
            point = 0
        End If
        If point > total_num_samp Then
            point = total_num_samp - 1
        End If
        Do While (point * samp_freq) <= start_freq And (point <= total_num_samp)
            If start_freq > 0 Then
                point = point + 1
            Else
                ' Reached only when start_freq is exactly 0 (negatives were raised to 1), and then
                ' advances two points per step.
                point = point + 2
            End If
        Loop
        If point >= total_num_samp Then
            point = total_num_samp - 1
        End If

        ' The peak starts from the point after the first averaged one and is always converted to
        ' dB, whatever the plot mode.
        Dim start_amp As Double = VoltageCurrentConversion.ConvertToDecibelVC(demod_data(point + 1), 20)
        noise_sum = 0
        num_points_added = 0

        Do Until ((point > demod_data.GetUpperBound(0)))
            current_point_freq = point * samp_freq
            If current_point_freq >= end_freq Then
                Exit Do
            Else
                If plot_mode = ZenroLin.belmemex.emax.Constants.DB_UNIT Then
                    current_amp = VoltageCurrentConversion.ConvertToDecibelVC(demod_data(point), 20)
                Else
                    current_amp = demod_data(point)
                End If
                ' Points equal to 1.0E+308 still count toward the average but never become the
                ' peak.
                If (current_amp > start_amp) And (current_amp <> 1.0E+308) Then
                    start_amp = current_amp
                End If
                temp_sum = current_amp
                noise_sum = noise_sum + temp_sum
                point = point + 1
                num_points_added = num_points_added + 1
            End If
        Loop
        fp_noise_peak = start_amp
        ' noise_sum is a Single, so long ranges accumulate at single precision.
        If num_points_added > 0 Then NoiseLvlAverage = noise_sum / num_points_added
        LogCalculation("CalcNoiseLvlAverage", NoiseLvlAverage, active_test_data.com.m_Mode)
    End Function

    ''' <summary>
    '''   Calculates the poles
    ''' </summary>
    Public Shared Function NPPoles(ByVal np_frequency As Single, ByVal np_speed As Single, Optional data_mode As Mode = Mode.PRODUCTION) As Single
        ' Derives the pole count from 120 * frequency / speed and rounds it using the text of
        ' poles/2: a fractional part above 0.5 adds one to the whole part of poles. Frequency 60
        ' at speed 1000 gives 7.2; half is 3.6, so the result is 8. At speed 1750, 4.114 halves to
        ' 2.057, so the result is 4. Speed 0 returns -1, anything below 2 returns 2, and an
        ' exception returns 0.
        Try
            Dim poles As Single
            Dim half_poles As Single
            Dim array1 As Array
            Dim array2 As Array
            Dim int_poles As Integer
            If np_speed = 0 Then
                Return -1
            End If
            poles = (120 * np_frequency) / np_speed
            If poles < 2 Then
                Return 2
            End If
            ' Splitting on "." expects ToString to format the decimal point as "."; a whole number
            ' yields one element, and the whole part is returned unchanged.
            array1 = poles.ToString.Split(New Char() {"."c})
            half_poles = (poles / 2)
            array2 = half_poles.ToString.Split(New Char() {"."c})
            int_poles = array1(0)
            If array2.GetUpperBound(0) > 0 Then
                If Val("." & array2(1)) > 0.5 Then
                    Return int_poles + 1
                Else
                    Return int_poles
                End If
            Else
                Return int_poles
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    '''   Calculates the sync speed
    ''' </summary>
    Public Shared Function SyncSpeed(ByVal carrier_freq As Single, ByVal np_poles As Single, Optional data_mode As Mode = Mode.PRODUCTION) As Single
        ' Returns 120 * carrier_freq / np_poles, so 60 and 4 give 1800; zero poles returns -1. The
        ' result is logged, and errors are logged and rethrown.
        Dim sync_speed As Single

        Try
            If np_poles = 0 Then
                sync_speed = -1
            Else
                sync_speed = (120 * carrier_freq) / np_poles
            End If
            LogCalculation("CalcSyncSpeed", sync_speed, data_mode)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            LogCalculation("CalcSyncSpeed", sync_speed, data_mode)
            Throw ex
        End Try

        Return sync_speed
    End Function

End Class
