' Turns one capture message, a JSON document of base64 channel blocks plus setup values, into a
' filled ActiveTestData and passes it to the calculation and save classes for its test type.
' Channel scale factors and phase labels come first from the configuration DataSet. Each block is
' then decoded into a row of a local raw-data DataSet, tagged with a measurement location. One
' ActiveTestData is filled with asset, section, frequency and setup values, and at most one of the
' inrush, demodulation, eccentricity, rotor-evaluation or power paths runs, chosen by
' test_type_id; each path calculates and appends a setup row to the test template. The method
' returns that ActiveTestData, or, on an exception no inner Catch handles, writes a log beside the
' assembly and returns an error string.
Imports System.IO
Imports ZenroLin
Imports ZenroLin.belmemex
Imports ZenroLin.belmemex.emax
Imports Newtonsoft.Json.Linq

Partial Public Class EmaxCalculations
    Implements ICloneable


    ''' <summary>
    ''' Takes the capture JSON, the asset's site and id, three late-bound helper objects and two
    ''' configuration DataSets. pdo_obj supplies asset summaries and templates and is handed to the
    ''' save classes; cost_analysis_obj reaches only the power calculation, and charting_obj only
    ''' the demodulation one. A non-empty diagnostic_file turns on reading replacement power samples
    ''' from that CSV. create_csv asks the inrush, demodulation, eccentricity and rotor-evaluation
    ''' paths to dump their raw data. The result is typed Object: callers get either the
    ''' ActiveTestData or a string starting "ProcessEAMRequest - EX:", and must check which one came
    ''' back.
    ''' </summary>
    Public Function ProcessEAMCaptureATD_old(ByVal show_capture_data_internal_bod As String, _
                                           ByVal asset_org_site As String, ByVal asset_uuid As String, _
                                           ByVal pdo_obj As Object, _
                                           ByVal cost_analysis_obj As Object, _
                                           ByVal charting_obj As Object, _
                                           ByVal scm_config_dataset As DataSet, _
                                           ByVal sections_summary_dataset As DataSet, _
                                           Optional ByVal diagnostic_file As String = "", _
                                           Optional ByVal create_csv As Boolean = False) As Object

        ' Copied before the Try, so the outer Catch can still write this text under its own
        ' heading in the error log.
        Dim show_capture_data_internal_bod_org As String = show_capture_data_internal_bod

        ' Everything below runs inside this one Try. Any exception that no inner Catch handles
        ' ends processing, writes the asset's error log and returns a string instead of the
        ' ActiveTestData.
        Try
            Dim active_test_data As ZenroLin.belmemex.emax.ActiveTestData
            Dim diagnostic_mode As Boolean = False
            ' diagnostic_mode only starts out true here. The CSV step further down sets it back to
            ' False when the named file does not exist, and that controls what the power path
            ' does.
            If Not diagnostic_file = "" Then
                diagnostic_mode = True
            End If
            Dim emax_calculation_obj As New EmaxCalculations
            Dim station_id As String = ""
            ' Maps each capture block's channel name to its base64 data, so the decode loop can
            ' find a row's samples from the row's name alone.
            Dim c1c2c3V1V2V3Raw As New Dictionary(Of String, String)
            ' Maps a physical channel number, held as text, to a label V1..V3 or C1..C3. It is
            ' filled by the configuration loop and read when tagging raw-data rows.
            Dim phasetoV1V2V3Lookup As New Dictionary(Of String, String)
            ' Maps a label V1..V3 or C1..C3 to its scale factor. All three labels of one kind are
            ' always added together with the same value.
            Dim chanToScaleFactorLookup As New Dictionary(Of String, Double)
            ' The message is parsed here and again into objMessageSource1. The two JObjects are
            ' independent, and apart from the test type id below, the rest of the method reads
            ' from the second.
            Dim objMessageSource As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(show_capture_data_internal_bod)
            ' Typed Short, yet later compared with string literals such as "12". VB converts the
            ' string to a number for those tests, so "12" and 12 both match a test type of 12. A
            ' missing or non-numeric test_type_id throws into the outer Catch.
            Dim m_test_type_id As Short = Convert.ToInt16(objMessageSource.Item("captureData").Item("test_type_id"))
            Dim objMessageSource1 As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(show_capture_data_internal_bod)
            Dim section_name As String = ""
            Dim tech_class_name As String = ""
            Dim section_id As Integer
            Dim tablephychannel As DataTable
            Dim tablephy As DataTable
            Dim tablepoweracrows As DataTable
            Dim test_event_count As Integer
            '==============================================================================

            If Not scm_config_dataset Is Nothing Then

                Dim tabledropdownchanel As DataTable = scm_config_dataset.Tables("q_belmemex_scm_config_drop_list_by_channel")

                ' Physical channel rows. They supply the conversion ratios below and the audit
                ' columns copied into every setup row, which read row 0; so this table needs at
                ' least one row on each path that appends a setup row.
                tablephychannel = scm_config_dataset.Tables("q_belmemex_channel_items")

                Dim tabledropdown As DataTable = scm_config_dataset.Tables("q_belmemex_scm_num_data_config_by_channel")

                ' Numeric setup rows keyed by ts_nc_id. They are read again after the message's
                ' setup points, so their values take precedence over the message.
                tablephy = scm_config_dataset.Tables("q_belmemex_channel_num_data")
                Dim tabletslist As DataTable = scm_config_dataset.Tables("q_belmemex_ts_list_values")

                Dim tablerefcalcfactor As DataTable = scm_config_dataset.Tables("q_belmemex_ref_scm_default_calc_factor")

                ' sections_summary_dataset is read only inside this block, so it must be non-null
                ' whenever scm_config_dataset is.
                Dim tablesectionssummary As DataTable = sections_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id")

                ' The section id comes from the test_section of the capture table's first row, so
                ' the capture table must hold at least one row or this line throws.
                section_id = CInt(scm_config_dataset.Tables("capture").Rows(0).Item("test_section"))
                ' Rows keyed by ts_nc_id that the inrush branch reads for capture type, capture
                ' length, trigger method and pre-trigger duration.
                tablepoweracrows = scm_config_dataset.Tables("q_belmemex_ts_channel_num_data_by_channel")

                ' Looks up the section in the summary by its id. If no row matches, FirstOrDefault
                ' returns Nothing and the reads on the next lines throw, sending control to the
                ' outer Catch.
                Dim section_row As DataRow = _
                       (From c In tablesectionssummary.Rows _
                        Where CInt(c.Item("belmemex_as_sect_id")) = section_id).FirstOrDefault()
                section_id = CInt(section_row.Item("belmemex_as_sect_id"))
                section_name = section_row.Item("belmemex_as_sect_name")

                tech_class_name = section_row.Item("belmemex_class_name")

                'can probably do a more efficient search, but seems like enumerable search must be on all items. This may search first step.
                'we are assuming phase a is the base....should pick phase A and then look for others.

                For Each dr As DataRow In scm_config_dataset.Tables("capture").Rows
                    ' Voltage, Current and Inrush rows each set three labels from one physical
                    ' channel. Only the first Voltage row is used, and later ones reach Continue
                    ' For. Current and Inrush both write the C labels, so whichever of them comes
                    ' first in the capture table decides the current factor and channels. Rows of
                    ' any other application_type are passed over.
                    If dr.Item("application_type").ToString() = "Voltage" Then
                        'we need to pick any ph and not worry about which ph as data values come from scm
                        Dim rowphychan As DataRow = _
                                               (From c In tablephychannel.Rows _
                                                Where c.Item("fixed_conversion_factor").ToString() = dr.Item("channel_scale_factor")).FirstOrDefault()
                        ' Scale factor = fixed_conversion_factor / (magnelab_ratio ×
                        ' sensor_ratio); for example 1000 / (10 × 2) gives 50. The channel row is
                        ' found by comparing its factor as text, so channel_scale_factor must
                        ' match that text exactly. With no match rowphychan is Nothing and this
                        ' line throws.
                        Dim scalefactorVS As Double = Convert.ToDouble(rowphychan.Item("fixed_conversion_factor")) _
                            / (Convert.ToDouble(rowphychan.Item("magnelab_ratio")) * Convert.ToDouble(rowphychan.Item("sensor_ratio")))
                        If Not chanToScaleFactorLookup.ContainsKey("V1") Then
                            chanToScaleFactorLookup.Add("V1", scalefactorVS)
                            chanToScaleFactorLookup.Add("V2", scalefactorVS)
                            chanToScaleFactorLookup.Add("V3", scalefactorVS)
                            ' The first physical channel becomes V1 and the next two V2 and V3: a
                            ' physical_channel of 4 maps "4", "5" and "6". Add throws if a number
                            ' is already taken, for example when the current range overlaps the
                            ' voltage range.
                            phasetoV1V2V3Lookup.Add(rowphychan.Item("physical_channel").ToString().Trim(), "V1")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 1).ToString().Trim(), "V2")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 2).ToString().Trim(), "V3")
                        Else
                            Continue For
                        End If

                    ElseIf dr.Item("application_type").ToString() = "Current" Then
                        Dim rowphychan As DataRow = _
                               (From c In tablephychannel.Rows _
                                Where c.Item("fixed_conversion_factor").ToString() = dr.Item("channel_scale_factor")).FirstOrDefault()
                        Dim scalefactorVS As Double = Convert.ToDouble(rowphychan.Item("fixed_conversion_factor")) _
                            / (Convert.ToDouble(rowphychan.Item("magnelab_ratio")) * Convert.ToDouble(rowphychan.Item("sensor_ratio")))
                        ' Same derivation as the voltage block. It fills C1..C3 from the current
                        ' channel's physical number onward, with one shared factor.
                        If Not chanToScaleFactorLookup.ContainsKey("C1") Then
                            chanToScaleFactorLookup.Add("C1", scalefactorVS)
                            chanToScaleFactorLookup.Add("C2", scalefactorVS)
                            chanToScaleFactorLookup.Add("C3", scalefactorVS)
                            phasetoV1V2V3Lookup.Add(rowphychan.Item("physical_channel").ToString().Trim(), "C1")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 1).ToString().Trim(), "C2")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 2).ToString().Trim(), "C3")
                        Else
                            Continue For
                        End If

                    ElseIf dr.Item("application_type").ToString() = "Inrush" Then
                        Dim rowphychan As DataRow = _
                               (From c In tablephychannel.Rows _
                                Where c.Item("fixed_conversion_factor").ToString() = dr.Item("channel_scale_factor")).FirstOrDefault()
                        Dim scalefactorVS As Double = Convert.ToDouble(rowphychan.Item("fixed_conversion_factor")) _
                            / (Convert.ToDouble(rowphychan.Item("magnelab_ratio")) * Convert.ToDouble(rowphychan.Item("sensor_ratio")))
                        ' Inrush rows write the same C labels. If a Current row came first, this
                        ' branch only skips.
                        If Not chanToScaleFactorLookup.ContainsKey("C1") Then
                            chanToScaleFactorLookup.Add("C1", scalefactorVS)
                            chanToScaleFactorLookup.Add("C2", scalefactorVS)
                            chanToScaleFactorLookup.Add("C3", scalefactorVS)
                            phasetoV1V2V3Lookup.Add(rowphychan.Item("physical_channel").ToString().Trim(), "C1")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 1).ToString().Trim(), "C2")
                            phasetoV1V2V3Lookup.Add((CInt(rowphychan.Item("physical_channel")) + 2).ToString().Trim(), "C3")
                        Else
                            Continue For
                        End If


                    End If

                Next


            End If
            '=================================================================================

            Dim array_data_values_by_test_type As JArray
            Dim channel_map_values_by_test As JArray
            Dim q_belmemex_ts_num_data_values_by_asset As JArray

            ' captureDataBlock holds one entry per channel, each with a "channel" name and base64
            ' "data". q_belmemex_ts_num_data_by_asset holds named setup points read further down.
            array_data_values_by_test_type = objMessageSource1.Item("captureData").Item("captureDataBlock")
            channel_map_values_by_test = objMessageSource1.Item("captureData").Item("scmConfigurationBlock")
            q_belmemex_ts_num_data_values_by_asset = objMessageSource1.Item("captureData").Item("q_belmemex_ts_num_data_by_asset")
            ' Built only in this method and passed to the RawDataFormatter calls that fill each
            ' path's raw data from the decoded blocks.
            Dim dsRawData As New DataSet
            Dim rawDataTable As DataTable
            ' One row per captured channel. raw_data receives the decoded Single array later, and
            ' belmemex_mloc_type_id tells the formatters which phase and quantity the row carries.
            rawDataTable = dsRawData.Tables.Add("q_belmemex_test_raw_data")
            ' Typed Object, so a whole Single array can sit in one cell.
            Dim columnRawData As DataColumn = New DataColumn("raw_data", System.Type.GetType("System.Object"))
            Dim columnTestMlocId As DataColumn = New DataColumn("belmemex_mloc_type_id", GetType(Int32))
            Dim columnChannelName As DataColumn = New DataColumn("name", GetType(String))

            dsRawData.Tables("q_belmemex_test_raw_data").Columns.Add(columnRawData)
            dsRawData.Tables("q_belmemex_test_raw_data").Columns.Add(columnTestMlocId)
            dsRawData.Tables("q_belmemex_test_raw_data").Columns.Add(columnChannelName)
            'convert back to Raw Data Object
            Dim block_index As Integer = 0
            ' Zero blocks give an empty table, and both the tagging loop and the decode loop then
            ' do nothing, leaving arrDataPoints Nothing.
            Dim length_children As Integer = array_data_values_by_test_type.Children().Count
            '1. convert to int raw data
            For block_index = 0 To length_children - 1
                Dim jsonRawDataRow As JObject = array_data_values_by_test_type(block_index)
                ' Adding the same channel name twice throws ArgumentException, so channel names
                ' within captureDataBlock must be unique.
                c1c2c3V1V2V3Raw.Add(jsonRawDataRow("channel"), jsonRawDataRow("data"))
                Dim rawdatarow As DataRow = dsRawData.Tables("q_belmemex_test_raw_data").NewRow()
                rawdatarow.Item("name") = jsonRawDataRow("channel")
                ' A channel found in the phase lookup gets the location its V/C label names.
                ' Otherwise a fixed default applies: 1, 2 and 3 give voltage phases A, B and C; 4
                ' and 5 give current phases A and B; 6 to 12 give current phase C. Any other
                ' channel name still gets a row, but with belmemex_mloc_type_id left as DBNull.
                Select Case jsonRawDataRow("channel")
                    Case "1"
                        ' The lookup overrides the default. If the voltage row's physical channel
                        ' was 1, "1" maps to V1 and VoltagePhaseA. If the current row's physical
                        ' channel was 1, "1" maps to C1 and CurrentPhaseA.
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                        End If
                    Case "4"
                        ' With a voltage physical channel of 4, "4" maps to V1 and becomes
                        ' VoltagePhaseA, not the default CurrentPhaseA.
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                        End If
                    Case "2"
                        ' A current physical channel of 1 puts "2" at C2, giving CurrentPhaseB
                        ' rather than the default VoltagePhaseB.
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                        End If
                    Case "5"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                        End If
                    Case "3"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                        End If
                    Case "6"
                        ' Channels 6 to 12 default to CurrentPhaseC. A voltage block starting at
                        ' physical channel 4 would instead give "6" the label V3 and
                        ' VoltagePhaseC.
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "7"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "8"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "9"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "10"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "11"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                    Case "12"
                        If phasetoV1V2V3Lookup.ContainsKey(jsonRawDataRow("channel")) Then
                            Dim voltagecomponent As String = phasetoV1V2V3Lookup(jsonRawDataRow("channel"))
                            Select Case voltagecomponent
                                Case "V1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseA
                                Case "V2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseB
                                Case "V3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.VoltagePhaseC
                                Case "C1"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseA
                                Case "C2"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseB
                                Case "C3"
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                                Case Else
                                    rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                            End Select
                        Else
                            rawdatarow.Item("belmemex_mloc_type_id") = BelmemexMeasurementLocationTypes.CurrentPhaseC
                        End If
                End Select

                ' Every block gets a row, tagged or not, so the decode loop below sees exactly one
                ' row per block, in block order.
                dsRawData.Tables("q_belmemex_test_raw_data").Rows.Add(rawdatarow)

            Next

            ' Stays Nothing unless the whole file was read. The power path uses it only when it is
            ' non-null and diagnostic_mode is still true.
            Dim arrDiagnosticData() As Integer = Nothing
            '==get diagnostic info
            Try
                Dim lstdata As New List(Of Integer)
                If diagnostic_mode Then


                    If Not diagnostic_file = "" Then
                        If System.IO.File.Exists(diagnostic_file) Then
                            ' The first line is read as headers and skipped. Each later line must
                            ' have at least six integer fields, appended in column order, so the
                            ' list interleaves six values per sample row: 100 data lines give 600
                            ' values.
                            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(diagnostic_file)
                            MyReader.Delimiters = New String() {","}
                            MyReader.TextFieldType = FileIO.FieldType.Delimited
                            'Loop through rows in the file 
                            Dim headers As String = MyReader.ReadLine()
                            Dim counter As Integer = 0
                            While Not MyReader.EndOfData

                                Dim currentRow As String()
                                'Read current row fields into the string array
                                currentRow = MyReader.ReadFields()
                                lstdata.Add(Convert.ToInt32(currentRow(0)))
                                lstdata.Add(Convert.ToInt32(currentRow(1)))
                                lstdata.Add(Convert.ToInt32(currentRow(2)))
                                lstdata.Add(Convert.ToInt32(currentRow(3)))
                                lstdata.Add(Convert.ToInt32(currentRow(4)))
                                lstdata.Add(Convert.ToInt32(currentRow(5)))

                                counter = counter + 1

                            End While
                            End Using
                            ' The list is copied to an array only after the reader closes. An
                            ' exception partway through the file skips this copy, and the empty
                            ' Catch below leaves arrDiagnosticData Nothing.
                            arrDiagnosticData = New Integer(lstdata.Count - 1) {}
                            For ii = 0 To lstdata.Count - 1
                                arrDiagnosticData(ii) = lstdata(ii)
                            Next

                        Else
                            ' A missing file turns diagnostic mode off, so the power path formats
                            ' the captured blocks instead.
                            diagnostic_mode = False
                        End If
                    End If

                End If


            Catch ex As Exception

            End Try


            '======================================================================


            Dim strData As String = ""
            Dim stringDataPoints() As Single = Nothing
            Dim arrDataPoints() As Int32 = Nothing
            Dim currentFreq As Integer = 1
            Dim arrDataPointsTotal() As Int32 = Nothing

            For Each r As DataRow In dsRawData.Tables("q_belmemex_test_raw_data").Rows

                ' Each row's name was added to the dictionary in the same loop that created the
                ' row, so this lookup finds its key.
                strData = c1c2c3V1V2V3Raw(r.Item("name"))
                Dim binBytes() As Byte = Convert.FromBase64String(strData)
                ' Decodes the base64 bytes into Singles, which come back through stringDataPoints.
                ' That array is stored on the row as raw_data, where the formatters read it.
                Global.belmemex.util.General.BinarytoIEEE(binBytes, stringDataPoints)
                r.Item("raw_data") = stringDataPoints
                ' Convert.ToInt32 rounds each Single to the nearest integer, with halves going to
                ' the even one: 2.5 becomes 2, 3.5 becomes 4 and 3.7 becomes 4.
                arrDataPoints = Array.ConvertAll(Of Single, Integer)(stringDataPoints, Function(str) Convert.ToInt32(str))

                ' arrDataPointsTotal joins every channel end to end. Two blocks of 1000 samples
                ' give 2000 values, first block first.
                If arrDataPointsTotal Is Nothing Then
                    arrDataPointsTotal = arrDataPoints
                Else
                    arrDataPointsTotal = arrDataPointsTotal.Concat(arrDataPoints).ToArray()
                End If
                currentFreq = currentFreq + 1
            Next


            '===================

            'Phase 2
            Dim refObjects = New ReferenceObjects

            ' The single ActiveTestData that each later step fills and passes to the calculation
            ' and save classes, and that the method returns.
            active_test_data = New ZenroLin.belmemex.emax.ActiveTestData

            ' CodeBase is a URI-form string, converted to a local path through Uri.LocalPath.
            active_test_data.assemblyLocation = Path.Combine(New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)).LocalPath)


            active_test_data.com.m_TestTypeId = Convert.ToInt32(objMessageSource1.Item("captureData").Item("test_type_id"))

            'Need to set .defCSFactorA related to the test type
            'for eamDas ts currently C1 is the only current used so come up with some channel name or parameter name that is uniquq 

            If (chanToScaleFactorLookup.ContainsKey("V1")) Then
                ' Set only when the configuration loop saw a Voltage row. Otherwise the voltage
                ' factors keep whatever ActiveTestData starts with.
                active_test_data.com.defVSFactorA = chanToScaleFactorLookup("V1")
                active_test_data.com.defVSFactorB = chanToScaleFactorLookup("V2")
                active_test_data.com.defVSFactorC = chanToScaleFactorLookup("V3")
            End If
            If (chanToScaleFactorLookup.ContainsKey("C1")) Then
                ' Set only when a Current or Inrush row was seen; both share these C factors.
                active_test_data.com.defCSFactorA = chanToScaleFactorLookup("C1")
                active_test_data.com.defCSFactorB = chanToScaleFactorLookup("C2")
                active_test_data.com.defCSFactorC = chanToScaleFactorLookup("C3")
            End If

            active_test_data.com.defProbeSetting = 20

            active_test_data.com.defRawData = arrDataPoints
            ' Production mode here. The inrush branch later switches it to Diagnostic before
            ' running its calculations.
            active_test_data.com.m_Mode = ZenroLin.belmemex.emax.Mode.Production

            active_test_data.com.m_AssetTypeID = "1"
            active_test_data.com.m_AssetOrgSite = asset_org_site
            active_test_data.com.m_AssetUUID = asset_uuid

            'convert to UTC date time
            active_test_data.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTimeStandardFormat(DateTime.Now.ToUniversalTime.ToString, 0)
            active_test_data.com.m_BelmemexAssetSectionId = section_id
            ' The section name is stored in lower case and the class name in upper case.
            active_test_data.com.m_BelmemexAssetSectionName = section_name.ToLower
            active_test_data.com.m_BelmemexTechClassName = tech_class_name.ToUpper
            active_test_data.com.m_BelmemexTechClassId = 2    '2 is for MOTOR
            active_test_data.com.m_testLocItemID = 1
            active_test_data.com.m_isBaseline = 0


            active_test_data.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.Good
            ' pdo_obj is typed Object, so this and each later pdo_obj call bind at run time. A
            ' member it lacks raises an exception that the outer Catch logs.
            active_test_data.com.m_AssetSummary = pdo_obj.getBelmeMexAssetSummaryList(active_test_data.com.m_AssetOrgSite, active_test_data.com.m_AssetUUID)
            active_test_data.com.isAutoTest = True

            Dim nameplateDT As DataTable
            Dim NpFreq As Integer
            ' Any failure reading the nameplate falls back to 60: a missing table, no NpFreq row
            ' or a non-numeric value. NpFreq becomes the carrier frequency of whichever path runs.
            Try

                nameplateDT = scm_config_dataset.Tables("Nameplate")

                Dim nameplateDR As DataRow = (From dr In nameplateDT.Rows Where (dr("Item")) = "NpFreq").FirstOrDefault()
                NpFreq = Convert.ToInt32(nameplateDR("Value").ToString())
            Catch ex As Exception
                NpFreq = 60
            End Try


            Dim count As Integer = 0
            Dim length_children1_ As Integer = q_belmemex_ts_num_data_values_by_asset.Children().Count
            ' Setup points arrive by name in the message. "Line Frequency" is matched and left
            ' without action, and names not listed here are ignored.
            For count = 0 To length_children1_ - 1
                Dim jsonstRow1_ As JObject = q_belmemex_ts_num_data_values_by_asset(count)

                Select Case jsonstRow1_("ts_point_name")

                    Case "Line Frequency"

                    Case "Current Transformer Scale"
                        active_test_data.com.defCurrentTransScale = Convert.ToInt32(jsonstRow1_("data_value"))

                    Case "Potential Transformer Scale"
                        active_test_data.com.defPotentialTransScale = Convert.ToInt32(jsonstRow1_("data_value"))


                    Case "Phase Configuration"
                        active_test_data.com.defPhaseConfiguration = Convert.ToInt32(jsonstRow1_("data_value"))

                    Case "Phase Angle"
                        active_test_data.com.defPhaseAngle = Convert.ToInt32(jsonstRow1_("data_value"))

                    Case "Phase Sequence"
                        active_test_data.com.defPhaseRotationSeq = Convert.ToInt32(jsonstRow1_("data_value"))

                    Case "Missing Currents"
                        active_test_data.com.defMissingCurrents = Convert.ToInt32(jsonstRow1_("data_value"))

                End Select

            Next

            ' These run after the loop, so both transformer scales end at 1, whatever values the
            ' message carried.
            active_test_data.com.defCurrentTransScale = 1
            active_test_data.com.defPotentialTransScale = 1


            ' Rows of tablephy picked by ts_nc_id. Because they are read after the message's setup
            ' points, a row that exists replaces the message value, and a missing row leaves it.
            ' tablephy is set only when scm_config_dataset is non-null, so a null dataset throws
            ' here into the outer Catch.
            Dim row_phase_configuration As DataRow = (From dr In tablephy.Rows Where dr.Item("ts_nc_id") = "8").FirstOrDefault()
            Dim row_missing_currents As DataRow = (From dr In tablephy.Rows Where dr.Item("ts_nc_id") = "12").FirstOrDefault()
            Dim row_phase_angle As DataRow = (From dr In tablephy.Rows Where dr.Item("ts_nc_id") = "21").FirstOrDefault()
            Dim row_phase_sequence As DataRow = (From dr In tablephy.Rows Where dr.Item("ts_nc_id") = "9").FirstOrDefault()

            If Not IsNothing(row_phase_configuration) Then
                active_test_data.com.defPhaseConfiguration = Convert.ToInt32(row_phase_configuration.Item("data_value"))
            End If
            If Not IsNothing(row_phase_angle) Then
                active_test_data.com.defPhaseAngle = Convert.ToInt32(row_phase_angle.Item("data_value"))
            End If
            If Not IsNothing(row_missing_currents) Then
                active_test_data.com.defMissingCurrents = Convert.ToInt32(row_missing_currents.Item("data_value"))
            End If
            If Not IsNothing(row_phase_sequence) Then
                active_test_data.com.defPhaseRotationSeq = Convert.ToInt32(row_phase_sequence.Item("data_value"))
            End If

            ' num_sample and actual_samp_freq become the sample count and rate of whichever path
            ' runs. samp_freq_factor is read separately in each place that needs it.
            Dim numberOfSamples As Integer = Convert.ToInt32(objMessageSource1.Item("captureData").Item("num_sample"))


            ' get the sampling frequency
            Dim SampFreq As Single = Convert.ToSingle(objMessageSource1.Item("captureData").Item("captureEventData").Item("actual_samp_freq"))

            ' call the sub to handle the test data,Get number of samples
            If m_test_type_id = "12" Or m_test_type_id = "24" Or m_test_type_id = "22" Then

                Dim temprow_in_rush_capture_type As DataRow = _
                    (From c In tablepoweracrows.Rows _
                     Where c.Item("ts_nc_id") = "2").FirstOrDefault()

                ' The value of the ts_nc_id "2" row picks the capture type: "6" gives
                ' Locked_Rotor, while "1" and anything else give Running. The same row also picks
                ' the trigger method below, so "2" means Running with a pre-trigger sample count.
                ' With no "2" row the row is Nothing and this throws.
                Select Case temprow_in_rush_capture_type.Item("data_value")
                    Case "6"
                        CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Locked_Rotor
                    Case "1"
                        CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Running
                    Case Else
                        CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.Running
                End Select



                Dim row_capture_length As DataRow = _
                       (From c In tablepoweracrows.Rows _
                        Where c.Item("ts_nc_id") = "5").FirstOrDefault()

                ' An empty capture length falls back to 15. Otherwise the text must convert to
                ' Int16.
                If Not String.IsNullOrEmpty(row_capture_length.Item("data_value").ToString()) Then
                    CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureLength = _
                          Convert.ToInt16(row_capture_length.Item("data_value").ToString())
                Else
                    CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureLength = 15

                End If

                Dim rowinrushTriggermethod As DataRow = _
                             (From c In tablepoweracrows.Rows _
                              Where c.Item("ts_nc_id") = "2").FirstOrDefault()

                ' The data value is converted to a number and compared with 2. An empty value
                ' throws here rather than falling through to the else branch.
                If Convert.ToInt16(rowinrushTriggermethod.Item("data_value").ToString()) = "2" Then
                    Dim row_pre_trigger_duration As DataRow = _
                           (From c In tablepoweracrows.Rows _
                            Where c.Item("ts_nc_id") = "6").FirstOrDefault()
                    Dim preTriggerDuration As Integer = Convert.ToInt16(row_pre_trigger_duration.Item("data_value").ToString())
                    Dim actual_sampling_factor As Integer = Convert.ToInt32(objMessageSource1.Item("captureData").Item("samp_freq_factor"))
                    ' Pre-trigger samples = pre-trigger duration × sampling factor.
                    Dim preTriggerCount As Integer = preTriggerDuration * actual_sampling_factor

                    ' sync with frontend running code, only pre-trigger used for INRUSH
                    Dim calcNumSamples As Integer = numberOfSamples
                    ' CInt rounds the division to the nearest integer, with halves going to the
                    ' even one. With 30000 samples, a factor of 10 and a pre-trigger duration of
                    ' 5, SampNum is 30000 / 10 + 5 × 10 = 3050.
                    calcNumSamples = CInt(numberOfSamples / actual_sampling_factor)

                    calcNumSamples = calcNumSamples + preTriggerCount

                    CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).SampNum = calcNumSamples

                Else
                    'SampFreq=> 30 SampFreq/2 = first 15 seconds
                    'What if capture length is > 2 min? Limit is 30 min
                    Dim actual_sampling_factor As Integer = Convert.ToInt32(objMessageSource1.Item("captureData").Item("samp_freq_factor"))
                    Dim calcNumSamples As Integer
                    ' Without pre-trigger the count is capture length × sampling factor: the
                    ' default 15 with a factor of 10 gives 150.
                    calcNumSamples = CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).CaptureLength * actual_sampling_factor
                    CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).SampNum = calcNumSamples

                End If

            End If

            ' Called once the common fields and inrush settings are set, and before the template
            ' is fetched and any path runs.
            FillATDBasedOnTest(active_test_data)

            ' The template DataSet that the save classes and setup rows below write into. The
            ' power path fetches it again only if this left it Nothing.
            active_test_data.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(active_test_data.com.m_TestTypeId, active_test_data.com.m_BelmemexAssetSectionId, active_test_data.com.m_AssetUUID, active_test_data.com.m_AssetOrgSite)


            '============inrush csv dataset begin==============================================
            If m_test_type_id = "12" Or m_test_type_id = "24" Or m_test_type_id = "22" Then


                ' Any failure in this block is logged and swallowed, so the inrush calculations
                ' below still run with whatever RawData then holds.
                Try
                    Dim arrData() As Integer = Nothing
                    Dim need_to_save As Boolean = False
                    Dim need_to_start_up_estimate As Boolean = False

                    Dim lstdata As New List(Of Integer)

                    ' This fixed CSV path replaces the caller's diagnostic_file. If the file
                    ' exists, its samples become the inrush raw data; if not, the captured blocks
                    ' are formatted instead.
                    diagnostic_file = "c:\misc\EAMData\INRUSH_SIM.csv"
                    If Not diagnostic_file = "" Then
                        If System.IO.File.Exists(diagnostic_file) Then
                            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(diagnostic_file)
                            MyReader.Delimiters = New String() {","}
                            MyReader.TextFieldType = FileIO.FieldType.Delimited
                            'Loop through rows in the file 
                            Dim headers As String = MyReader.ReadLine()
                            Dim counter As Integer = 0
                            While Not MyReader.EndOfData
                                Dim currentRow As String()
                                'Read current row fields into the string array
                                currentRow = MyReader.ReadFields()
                                Select Case True
                                    ' Each line contributes six integers in column order,
                                    ' interleaving six channels per sample row. A line with fewer
                                    ' fields throws into the Catch below.
                                    Case m_test_type_id = 12 Or m_test_type_id = 24 Or m_test_type_id = 22
                                        lstdata.Add(Convert.ToInt32(currentRow(0)))
                                        lstdata.Add(Convert.ToInt32(currentRow(1)))
                                        lstdata.Add(Convert.ToInt32(currentRow(2)))
                                        lstdata.Add(Convert.ToInt32(currentRow(3)))
                                        lstdata.Add(Convert.ToInt32(currentRow(4)))
                                        lstdata.Add(Convert.ToInt32(currentRow(5)))
                                End Select

                                counter = counter + 1

                            End While
                            End Using
                            ReDim arrData(lstdata.Count - 1)
                            For ii = 0 To lstdata.Count - 1
                                arrData(ii) = lstdata(ii)
                            Next
                            ' Test type 22 gets a Double copy placed in both defRawData and the
                            ' inrush RawData. Types 12 and 24 get the Integer array, in RawData
                            ' only.
                            If m_test_type_id = 22 Then

                                Dim arrDataDouble() As Double = New Double(arrData.Length - 1) {}
                                For ii = 0 To arrData.Length - 1
                                    arrDataDouble(ii) = arrData(ii)
                                Next

                                'For current test type, raw data size = (sample size * 2) - (sample size / 2)
                                CType(active_test_data.com, ZenroLin.belmemex.emax.ActiveTestData.clsCommon).defRawData = arrDataDouble
                                CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).RawData = arrDataDouble
                            Else
                                CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).RawData = arrData
                            End If

                        Else
                            diagnostic_mode = False
                            ' Fallback: the formatter fills the inrush RawData from the decoded
                            ' blocks, given the test type.
                            RawDataFormatter.FomatPowerRawData(dsRawData, CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).RawData, m_test_type_id)

                        End If
                    End If
                Catch ex As Exception
                    ' The log file sits in an ErrorLog folder beside the assembly and is named
                    ' after the asset. Repeated failures for one asset therefore append to one
                    ' file.
                    Dim filelocation As String = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\" & "EAMCaptureAsset_" & asset_uuid & ".txt")).LocalPath()


                    Dim file As FileInfo = New FileInfo(filelocation)
                    ' Creating the folder covers the first failure. Otherwise each file in it last
                    ' accessed more than five days ago is deleted first, which can include this
                    ' asset's own log.
                    If Not file.Directory.Exists() Then
                        Dim dir = System.IO.Directory.CreateDirectory(file.DirectoryName)
                    Else
                        Dim fileFolder As String
                        Dim filesInDir As String()
                        fileFolder = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\")).LocalPath()
                        filesInDir = System.IO.Directory.GetFiles(fileFolder)
                        For Each currentFile As String In filesInDir
                            Dim finfo As New FileInfo(currentFile)
                            If finfo.LastAccessTime < DateTime.Now.AddDays(-5) Then
                                finfo.Delete()
                            End If
                        Next
                    End If

                    ' Opens the file in append mode, then writes the exception, a marker line and
                    ' the full message.
                    Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(filelocation, True)
                    sw.WriteLine(ex.ToString())
                    sw.WriteLine("===============INRUSH SIM EXCEPTION ================")
                    sw.WriteLine(show_capture_data_internal_bod)
                    sw.Close()

                End Try


                '============inrush csv dataset end==============================================

                active_test_data.inrush.VoltageScaleFactorA = active_test_data.com.defVSFactorA
                active_test_data.inrush.VoltageScaleFactorB = active_test_data.com.defVSFactorB
                active_test_data.inrush.VoltageScaleFactorC = active_test_data.com.defVSFactorC


                ' The inrush calculation takes the message's sampling rate and the nameplate
                ' frequency as carrier, set just below.
                active_test_data.inrush.SampFreq = SampFreq

                Dim actual_sampling_factor As Integer = Convert.ToInt32(objMessageSource1.Item("captureData").Item("samp_freq_factor"))

                ' samp_freq_factor is read again here, because the earlier reads were local to the
                ' sample-count branches.
                CType(active_test_data.inrush, ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp).SampFreqFactor = actual_sampling_factor
                ' The inrush path fixes transformer scales, phase angle and phase configuration at
                ' 1, and missing currents and both offsets at 0. The setup values read earlier do
                ' not reach it.
                active_test_data.inrush.PotentialTransformer = 1
                active_test_data.inrush.CurrentTransformer = 1
                active_test_data.inrush.PhaseAngle = 1
                active_test_data.inrush.PhaseConfiguration = 1
                active_test_data.inrush.MissingCurrents = 0

                active_test_data.inrush.Current_OffSet = 0
                active_test_data.inrush.Voltage_OffSet = 0

                active_test_data.inrush.CarrierFreq = NpFreq

                ' Mode switches to Diagnostic before the inrush calculations and stays that way
                ' through the save and the return.
                active_test_data.com.m_Mode = ZenroLin.belmemex.emax.Mode.Diagnostic
                If (create_csv) Then
                    ' When create_csv is set, writes the inrush raw data as six channels.
                    createDiagnosticModeCSV(active_test_data.inrush.RawData, 6, "INRUSH")
                End If

                ' The steps run in this order: build the calculator on refObjects and
                ' active_test_data, set Location, run CalcSpectrum, apply SetDefaultValues,
                ' estimate start-up, then save.
                Dim emax_calculations_inrush As New calculations.InRush(refObjects, active_test_data)


                '10/03/2017
                refObjects.Location = Path.Combine(New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)).LocalPath)
                emax_calculations_inrush.CalcSpectrum(False, 0, True, scm_config_dataset, True)

                SetDefaultValues(active_test_data)

                emax_calculations_inrush.calcEstimateStartUp(active_test_data)

                Dim save_inrush_data As New SaveInRushData(active_test_data)
                ' Save runs before the setup row below is appended to the template.
                save_inrush_data.Save(True, pdo_obj, False)


                ' Null ordering-sequence entries are removed before the new setup row is added.
                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate, Nothing)

                Dim newviewrowevent_setup As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

                newviewrowevent_setup.Item("asset_uuid") = asset_uuid
                newviewrowevent_setup.Item("belmemex_as_sect_id") = section_id
                ' data_value holds the whole configuration DataSet as XML.
                newviewrowevent_setup.Item("data_value") = scm_config_dataset.GetXml().ToString()
                ' gmt_last_updated takes local DateTime.Now, not the UTC time stored in
                ' m_GMTTestDateTime.
                newviewrowevent_setup.Item("gmt_last_updated") = DateTime.Now()
                newviewrowevent_setup.Item("test_type_id") = m_test_type_id

                ' The audit columns come from the first physical channel row.
                newviewrowevent_setup.Item("last_upd_db_site") = tablephychannel.Rows(0).Item("last_upd_db_site")
                newviewrowevent_setup.Item("last_upd_db_id") = tablephychannel.Rows(0).Item("last_upd_db_id")
                newviewrowevent_setup.Item("rstat_type_code") = tablephychannel.Rows(0).Item("rstat_type_code")

                ' If reading lc_isPending fails, for instance because the source table has no such
                ' column, the row gets "0" instead.
                Try
                    newviewrowevent_setup.Item("lc_isPending") = tablephychannel.Rows(0).Item("lc_isPending")
                Catch ex As Exception
                    newviewrowevent_setup.Item("lc_isPending") = "0"

                End Try

                active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(newviewrowevent_setup)

                ' Runs after the row is added, on the same template and common data.
                TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)


            End If '==end of inrush csv


            ' At most one case runs. These ids do not overlap the inrush or power ids, and any
            ' other id skips all calculation and returns the filled ActiveTestData.
            Select Case m_test_type_id

                Case "15"
                    ' The outer Try passes any failure in demodulation on to the outer Catch,
                    ' which logs it and returns the error string.
                    Try
                        ' The inner Try guards only the CSV read. Its Catch logs and carries on,
                        ' so the calculations below run whether or not the file loaded.
                        Try
                            Dim arrData() As Integer = Nothing
                            Dim need_to_save As Boolean = False
                            Dim need_to_start_up_estimate As Boolean = False

                            Dim lstdata As New List(Of Integer)

                            ' Demodulation uses its own fixed CSV path. Each line contributes only
                            ' its first column, giving one value per line.
                            diagnostic_file = "c:\misc\EAMData\DEMOD_SIM.csv"
                            If Not diagnostic_file = "" Then
                                If System.IO.File.Exists(diagnostic_file) Then
                                    Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(diagnostic_file)
                                    MyReader.Delimiters = New String() {","}
                                    MyReader.TextFieldType = FileIO.FieldType.Delimited
                                    'Loop through rows in the file 
                                    Dim headers As String = MyReader.ReadLine()
                                    Dim counter As Integer = 0
                                    While Not MyReader.EndOfData
                                        Dim currentRow As String()
                                        'Read current row fields into the string array
                                        currentRow = MyReader.ReadFields()
                                        lstdata.Add(Convert.ToInt32(currentRow(0)))

                                        counter = counter + 1

                                    End While
                                    End Using
                                    ReDim arrData(lstdata.Count - 1)
                                    For ii = 0 To lstdata.Count - 1
                                        arrData(ii) = lstdata(ii)
                                    Next

                                    ' The CSV values become demod.rawData. The formatter call
                                    ' below runs whether or not this happened.
                                    active_test_data.demod.rawData = arrData

                                Else
                                    diagnostic_mode = False

                                End If
                            End If

                        Catch ex As Exception
                            Dim filelocation As String = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\" & "EAMCaptureAsset_" & asset_uuid & ".txt")).LocalPath()


                            Dim file As FileInfo = New FileInfo(filelocation)
                            If Not file.Directory.Exists() Then
                                Dim dir = System.IO.Directory.CreateDirectory(file.DirectoryName)
                            Else
                                Dim fileFolder As String
                                Dim filesInDir As String()
                                fileFolder = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\")).LocalPath()
                                filesInDir = System.IO.Directory.GetFiles(fileFolder)
                                For Each currentFile As String In filesInDir
                                    Dim finfo As New FileInfo(currentFile)
                                    If finfo.LastAccessTime < DateTime.Now.AddDays(-5) Then
                                        finfo.Delete()
                                    End If
                                Next
                            End If

                            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(filelocation, True)
                            sw.WriteLine(ex.ToString())
                            sw.WriteLine("===============DEMOD EXCEPTION ================")
                            sw.WriteLine(show_capture_data_internal_bod)
                            sw.Close()
                        End Try


                        ' The test is marked unsaved before the calculations.
                        active_test_data.com.m_IsTestSaved = False


                        ' Runs after the CSV step in both cases, receiving demod.rawData and the
                        ' decoded blocks.
                        RawDataFormatter.FomatCurrentRawData(dsRawData, active_test_data.demod.rawData)

                        If (create_csv) Then
                            createDiagnosticModeCSV(active_test_data.demod.rawData, 1, "DEMOD")
                        End If
                        active_test_data.demod.SampNum = numberOfSamples
                        active_test_data.demod.SampFreq = SampFreq
                        active_test_data.demod.CarrierFreq = NpFreq
                        active_test_data.demod.SampFreqFactor = Convert.ToInt32(objMessageSource1.Item("captureData").Item("samp_freq_factor"))


                        'new stuff for speed cal
                        active_test_data.com.defRawData = Nothing
                        ' defRawData takes a copy of the raw data before the calculations.
                        ' Afterwards demod.rawData is rebuilt from a copy of defRawData, so the
                        ' save sees that copy, not whatever the calculations left in
                        ' demod.rawData.
                        active_test_data.com.defRawData = active_test_data.demod.rawData.Clone()

                        Dim emax_calculations_demod = New calculations.Demod(refObjects, active_test_data, charting_obj)

                        ' runDemodSpectrumCalculations runs before CalcSpectrum, on the same
                        ' ActiveTestData.
                        emax_calculations_demod.runDemodSpectrumCalculations(False)
                        emax_calculations_demod.CalcSpectrum(False, True, pdo_obj, False)


                        active_test_data.demod.rawData = Nothing
                        active_test_data.demod.rawData = active_test_data.com.defRawData.Clone


                        SetDefaultValues(active_test_data)

                        Dim save_demod_data As New SaveDemodData(active_test_data)
                        save_demod_data.Save(True, pdo_obj, False)


                        FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate, Nothing)

                        Dim newviewrowevent_setup As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

                        newviewrowevent_setup.Item("asset_uuid") = asset_uuid
                        newviewrowevent_setup.Item("belmemex_as_sect_id") = section_id
                        newviewrowevent_setup.Item("data_value") = scm_config_dataset.GetXml().ToString()
                        newviewrowevent_setup.Item("gmt_last_updated") = DateTime.Now()
                        newviewrowevent_setup.Item("test_type_id") = m_test_type_id

                        newviewrowevent_setup.Item("last_upd_db_site") = tablephychannel.Rows(0).Item("last_upd_db_site")
                        newviewrowevent_setup.Item("last_upd_db_id") = tablephychannel.Rows(0).Item("last_upd_db_id")
                        newviewrowevent_setup.Item("rstat_type_code") = tablephychannel.Rows(0).Item("rstat_type_code")
                        ' This row also sets gmt_event, which the inrush, eccentricity and power
                        ' rows leave unset.
                        newviewrowevent_setup.Item("gmt_event") = DateTime.Now()

                        Try
                            newviewrowevent_setup.Item("lc_isPending") = tablephychannel.Rows(0).Item("lc_isPending")
                        Catch ex As Exception
                            newviewrowevent_setup.Item("lc_isPending") = "0"

                        End Try

                        active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(newviewrowevent_setup)

                        TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)

                    Catch ex As Exception
                        ' Throw without an argument keeps the original stack trace for the outer
                        ' Catch's log.
                        Throw
                    End Try


                Case "11"

                    ' Eccentricity follows the demodulation pattern: format, copy into defRawData,
                    ' calculate, restore rawData from that copy, then save.
                    RawDataFormatter.FomatCurrentRawData(dsRawData, active_test_data.eccen.rawData)


                    active_test_data.eccen.SampNum = numberOfSamples
                    active_test_data.eccen.SampFreq = SampFreq
                    active_test_data.eccen.CarrierFreq = NpFreq

                    If (create_csv) Then
                        ' When create_csv is set, three channels are written.
                        createDiagnosticModeCSV(active_test_data.eccen.rawData, 3, "ECCEN")
                    End If

                    active_test_data.com.defRawData = Nothing
                    active_test_data.com.defRawData = active_test_data.eccen.rawData.Clone()

                    Dim emax_calculations_eccen = New calculations.Eccen(refObjects, active_test_data)

                    emax_calculations_eccen.CalcSpectrum(False, False, True, True, scm_config_dataset)


                    active_test_data.eccen.rawData = Nothing
                    active_test_data.eccen.rawData = active_test_data.com.defRawData.Clone()
                    SetDefaultValues(active_test_data)

                    Dim save_eccen_data As New SaveEccentricityData(active_test_data)
                    save_eccen_data.Save(True, pdo_obj, False)

                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate, Nothing)

                    Dim newviewrowevent_setup As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

                    newviewrowevent_setup.Item("asset_uuid") = asset_uuid
                    newviewrowevent_setup.Item("belmemex_as_sect_id") = section_id
                    newviewrowevent_setup.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    newviewrowevent_setup.Item("gmt_last_updated") = DateTime.Now()
                    newviewrowevent_setup.Item("test_type_id") = m_test_type_id

                    newviewrowevent_setup.Item("last_upd_db_site") = tablephychannel.Rows(0).Item("last_upd_db_site")
                    newviewrowevent_setup.Item("last_upd_db_id") = tablephychannel.Rows(0).Item("last_upd_db_id")
                    newviewrowevent_setup.Item("rstat_type_code") = tablephychannel.Rows(0).Item("rstat_type_code")

                    Try
                        newviewrowevent_setup.Item("lc_isPending") = tablephychannel.Rows(0).Item("lc_isPending")
                    Catch ex As Exception
                        newviewrowevent_setup.Item("lc_isPending") = "0"

                    End Try

                    active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(newviewrowevent_setup)
                    TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)


                Case "14"
                    ' rawData is cleared before formatting, so no earlier array reaches the
                    ' formatter.
                    active_test_data.RotEval.rawData = Nothing

                    RawDataFormatter.FomatCurrentRawData(dsRawData, active_test_data.RotEval.rawData)
                    active_test_data.RotEval.Current_OffSet = 2
                    active_test_data.RotEval.SampNum = numberOfSamples
                    active_test_data.RotEval.SampFreq = SampFreq


                    active_test_data.RotEval.CarrierFreq = NpFreq


                    If (create_csv) Then
                        createDiagnosticModeCSV(active_test_data.RotEval.rawData, 3, "RotorEval")
                    End If

                    active_test_data.com.defRawData = Nothing
                    active_test_data.com.defRawData = active_test_data.RotEval.rawData.Clone()

                    ' The adjustment gets a clone and writes m_AdjustedRawData, and its Boolean
                    ' result gates the calculation and the save. When it is False neither of them
                    ' runs, but the setup row below is still appended.
                    Dim isAdjusted = RawDataAdjustment.EAMAdjustCurrentDataSCM( _
                         active_test_data.RotEval.rawData.Clone(), _
                            active_test_data.RotEval.m_AdjustedRawData, _
                            active_test_data.RotEval.CurrentScaleFactorA, _
                            active_test_data.RotEval.CurrentScaleFactorB, _
                            active_test_data.RotEval.CurrentScaleFactorC, _
                            active_test_data.RotEval.CurrentTransformer, _
                            active_test_data.RotEval.Current_OffSet, scm_config_dataset, _
                            active_test_data.com.m_BelmemexAssetSectionId, _
                            m_test_type_id, _
                            BelmemexMeasurementLocationTypes.CurrentComponent, _
                            active_test_data.com.m_Mode)

                    If isAdjusted Then

                        Dim calculations_rot_eval As New calculations.RotEval(refObjects, active_test_data)
                        calculations_rot_eval.CalculateRotEval(False, 1, True)

                        ' rawData is restored from the copy taken before the calculation, as in
                        ' the demodulation path.
                        active_test_data.RotEval.rawData = Nothing
                        active_test_data.RotEval.rawData = active_test_data.com.defRawData.Clone


                        'entry level result and not to skip PF Amp
                        If CType(active_test_data.RotEval, ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation).Speed > 0 And
                            CType(active_test_data.RotEval, ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation).Speed_lc_status = 0 Then
                            ' PFAmp runs only when the calculated speed is positive and its lc
                            ' status is 0.
                            PFAmp(active_test_data)

                        End If

                        SetDefaultValues(active_test_data)

                        Dim save_demod_data As New SaveRotorEvaluationData(active_test_data)
                        save_demod_data.Save(True, pdo_obj, False)

                    End If


                    FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate, Nothing)

                    Dim newviewrowevent_setup As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

                    newviewrowevent_setup.Item("asset_uuid") = asset_uuid
                    newviewrowevent_setup.Item("belmemex_as_sect_id") = section_id
                    newviewrowevent_setup.Item("data_value") = scm_config_dataset.GetXml().ToString()
                    newviewrowevent_setup.Item("gmt_last_updated") = DateTime.Now()
                    newviewrowevent_setup.Item("test_type_id") = m_test_type_id

                    newviewrowevent_setup.Item("last_upd_db_site") = tablephychannel.Rows(0).Item("last_upd_db_site")
                    newviewrowevent_setup.Item("last_upd_db_id") = tablephychannel.Rows(0).Item("last_upd_db_id")
                    newviewrowevent_setup.Item("rstat_type_code") = tablephychannel.Rows(0).Item("rstat_type_code")
                    newviewrowevent_setup.Item("gmt_event") = DateTime.Now()
                    Try
                        newviewrowevent_setup.Item("lc_isPending") = tablephychannel.Rows(0).Item("lc_isPending")
                    Catch ex As Exception
                        newviewrowevent_setup.Item("lc_isPending") = "0"

                    End Try

                    active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(newviewrowevent_setup)
                    TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)


            End Select


            ' Power path for test types 13, 21 and 19: choose raw data, adjust it, calculate,
            ' flatten it into six channels, then fill the template step by step.
            If m_test_type_id = "13" Or m_test_type_id = "21" Or m_test_type_id = "19" Then
                active_test_data.power.RawData = Nothing
                ' The diagnostic CSV replaces the captured data only if the file existed and was
                ' read in full.
                If diagnostic_mode AndAlso arrDiagnosticData IsNot Nothing Then

                    active_test_data.power.RawData = arrDiagnosticData

                Else
                    ' The formatter is given 13 as the test type for all three power types.
                    RawDataFormatter.FomatPowerRawData(dsRawData, CType(active_test_data.power, ZenroLin.belmemex.emax.ActiveTestData.clsPower).RawData, 13)
                End If

                active_test_data.power.Current_OffSet = 0
                active_test_data.power.Voltage_OffSet = 0

                '1. adjust data
                Dim isAdjusted As Boolean = RawDataAdjustment.EAMAdjustPowerDataSCM(active_test_data.power.RawData.Clone, active_test_data.power.m_AdjustedRawData, _
                                                                   active_test_data.power.VoltageScaleFactorA, _
                                                                   active_test_data.power.VoltageScaleFactorB, _
                                                                   active_test_data.power.VoltageScaleFactorC, _
                                                                   active_test_data.power.CurrentScaleFactorA, _
                                                                   active_test_data.power.CurrentScaleFactorB, _
                                                                   active_test_data.power.CurrentScaleFactorC, _
                                                                   active_test_data.power.CurrentTransformer, _
                                                                   active_test_data.power.PotentialTransformer, _
                                                                   active_test_data.power.Current_OffSet, _
                                                                   active_test_data.power.Voltage_OffSet, _
                                                                   scm_config_dataset, _
                                                                    active_test_data.com.m_BelmemexAssetSectionId, _
                                                                    m_test_type_id, BelmemexMeasurementLocationTypes.CurrentComponent, _
                                                                    ZenroLin.belmemex.emax.Mode.Production, _
                                                                    active_test_data)


                ' The calculation runs only when the adjustment succeeded, with sample count, rate
                ' and carrier frequency set just before it. The flattening and template steps
                ' below run either way.
                If isAdjusted Then
                    Dim emax_calculation_power As New calculations.Power(refObjects, active_test_data)

                    active_test_data.power.SampNum = numberOfSamples
                    active_test_data.power.SampFreq = SampFreq
                    active_test_data.power.CarrierFreq = NpFreq

                    active_test_data.power.BelmemexTechTypeId = 9
                    emax_calculation_power.Calc_PowerResults(1, cost_analysis_obj)
                End If

                '==================Flatten the multiple column to array orig col1 is V1, col2 is C1 col3 is v2 => becomes v1,c1,v2,c2...etc============

                Dim sizeOfHLmax As Integer = CInt((active_test_data.power.RawData.Length + 1) / 6 - 1)
                Dim i As Integer
                ' sizeOfHLmax is the last index of each channel array, and a VB array declared
                ' with (n) holds n + 1 elements. For 6000 raw values, (6000 + 1) / 6 − 1 ≈ 999.17
                ' rounds to 999, so each array holds 1000 elements and the loop reads up to index
                ' 5999.
                Dim arrV1(sizeOfHLmax) As Single
                Dim arrC1(sizeOfHLmax) As Single
                Dim arrV2(sizeOfHLmax) As Single
                Dim arrC2(sizeOfHLmax) As Single
                Dim arrV3(sizeOfHLmax) As Single
                Dim arrC3(sizeOfHLmax) As Single

                For i = 0 To sizeOfHLmax
                    arrV1(i) = active_test_data.power.RawData(i * 6 + 0)
                    arrC1(i) = active_test_data.power.RawData(i * 6 + 1)
                    arrV2(i) = active_test_data.power.RawData(i * 6 + 2)
                    arrC2(i) = active_test_data.power.RawData(i * 6 + 3)
                    arrV3(i) = active_test_data.power.RawData(i * 6 + 4)
                    arrC3(i) = active_test_data.power.RawData(i * 6 + 5)
                Next
                '==============================================================================================================================================
                If active_test_data.com.m_TestDataTemplate Is Nothing Then
                    active_test_data.com.m_TestDataTemplate = pdo_obj.getBelmeMexTestTemplate(active_test_data.com.m_TestTypeId, active_test_data.com.m_BelmemexAssetSectionId, active_test_data.com.m_AssetUUID, active_test_data.com.m_AssetOrgSite)
                End If
                ' Same setup-row build as the other paths, placed before the event and power data
                ' fills.
                Dim newviewrowevent_setup As DataRow = active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").NewRow()

                newviewrowevent_setup.Item("asset_uuid") = asset_uuid
                newviewrowevent_setup.Item("belmemex_as_sect_id") = section_id
                newviewrowevent_setup.Item("data_value") = scm_config_dataset.GetXml().ToString()
                newviewrowevent_setup.Item("gmt_last_updated") = DateTime.Now()
                newviewrowevent_setup.Item("test_type_id") = m_test_type_id

                newviewrowevent_setup.Item("last_upd_db_site") = tablephychannel.Rows(0).Item("last_upd_db_site")
                newviewrowevent_setup.Item("last_upd_db_id") = tablephychannel.Rows(0).Item("last_upd_db_id")
                newviewrowevent_setup.Item("rstat_type_code") = tablephychannel.Rows(0).Item("rstat_type_code")
                Try
                    newviewrowevent_setup.Item("lc_isPending") = tablephychannel.Rows(0).Item("lc_isPending")
                Catch ex As Exception
                    newviewrowevent_setup.Item("lc_isPending") = "0"

                End Try

                active_test_data.com.m_TestDataTemplate.Tables("belmemex_test_event_channel_test_setup").Rows.Add(newviewrowevent_setup)


                Dim channel_data_values As DataSet = pdo_obj.getTestEventsByAssetList(active_test_data.com.m_AssetOrgSite, active_test_data.com.m_AssetUUID, , , active_test_data.com.m_BelmemexAssetSectionId, active_test_data.com.m_TestTypeId, , , True, test_event_count)

                ' The template is filled in this order: GMT event, test event data, power numeric
                ' data, dynamic channel data, then scalar data.
                TestDataFiller.FillGMTEvent(active_test_data.com.m_TestDataTemplate, active_test_data.com)
                TestDataFiller.FillTestEventData(active_test_data.com.m_TestDataTemplate, active_test_data.com, Nothing)

                Dim save_power_data As New SavePowerData(active_test_data)
                save_power_data.FillPowerTestEventNumData(active_test_data.com.m_TestDataTemplate, active_test_data.com.m_GMTTestDateTime, active_test_data.com.m_AssetUUID, active_test_data.com.m_AssetOrgSite)
                ' Types 13 and 19 use FillPowerDynamicData, and 21 uses the drive-input variant.
                ' Both receive the six channel arrays.
                If m_test_type_id = 13 Or m_test_type_id = 19 Then

                    save_power_data.FillPowerDynamicData(active_test_data.com.m_TestDataTemplate, arrV1, arrC1, arrV2, arrC2, arrV3, arrC3, Nothing)
                ElseIf m_test_type_id = 21 Then
                    save_power_data.FillPowerDynamicData_DriveInput(active_test_data.com.m_TestDataTemplate, arrV1, arrC1, arrV2, arrC2, arrV3, arrC3)

                End If

                save_power_data.FillPowerScalarData(active_test_data.com.m_TestDataTemplate)

                ' get data from BTS to com_obj
                If active_test_data.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data") IsNot Nothing Then
                    ' convert IEEE to base64 stream
                    For Each testDataRow In active_test_data.com.m_TestDataTemplate.Tables("belmemex_sp_raw_data").Rows
                        ' DBNull cells are skipped by comparing the type name. Any other cell must
                        ' hold a Single array, which is replaced by its base64 text.
                        If testDataRow.Item("raw_data").GetType().ToString().ToLower() <> "system.dbnull" Then
                            Dim arr() As Single = testDataRow.Item("raw_data")

                            Dim newBinArr() As Byte = Nothing
                            Global.belmemex.util.General.IEEEtoBinary(arr, newBinArr)
                            Dim newArr As String = Convert.ToBase64String(newBinArr)
                            testDataRow.Item("raw_data") = newArr
                        End If
                    Next
                End If


                ' Null ordering-sequence entries are removed again after all power tables are
                ' filled.
                FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(active_test_data.com.m_TestDataTemplate, Nothing)
            End If


            ' Returned for every test type that reaches here, including ids that no path handles.
            Return active_test_data

        Catch ex As Exception

            ' The outer log writes the exception and both JSON texts under separate headings. The
            ' method then returns the error string instead of throwing.
            Dim filelocation As String = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\" & "EAMCaptureAsset_" & asset_uuid & ".txt")).LocalPath()


            Dim file As FileInfo = New FileInfo(filelocation)
            If Not file.Directory.Exists() Then
                Dim dir = System.IO.Directory.CreateDirectory(file.DirectoryName)
            Else
                Dim fileFolder As String
                Dim filesInDir As String()
                fileFolder = (New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\")).LocalPath()
                filesInDir = System.IO.Directory.GetFiles(fileFolder)
                For Each currentFile As String In filesInDir
                    Dim finfo As New FileInfo(currentFile)
                    ' Pruning goes by last access time, not creation time, and runs before this
                    ' failure's entry is appended.
                    If finfo.LastAccessTime < DateTime.Now.AddDays(-5) Then
                        finfo.Delete()
                    End If
                Next
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(filelocation, True)
            sw.WriteLine(ex.ToString())

            sw.WriteLine("===============Json Internal BOD below ================")
            sw.WriteLine(show_capture_data_internal_bod)

            sw.WriteLine("===============Json ORIGINAL BOD below ================")
            sw.WriteLine(show_capture_data_internal_bod_org)

            sw.Close()

            ' Callers can tell failure only by the returned String, because nothing is rethrown.
            Return "ProcessEAMRequest - EX:" + ex.ToString
        End Try

    End Function


End Class
