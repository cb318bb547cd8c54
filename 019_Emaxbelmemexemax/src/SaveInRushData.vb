' Turns the inrush capture held in an ActiveTestData object into a stored test record, and later
' writes edited inrush settings into that loaded record. Save works on a copy of
' ATD.com.m_TestDataTemplate and removes channel rows that a point capture does not use. It then
' fills the event, numeric, scalar and raw-data tables from ATD.inrush by passing a table name, a
' channel id and a value to SetDataValue or SetRawData, and encodes raw binary as Base64. Finally
' it passes the copy to the PDO object's createTest, keeps the copy as the new template and
' reloads ATD.com.m_TestDataDataSet. The Update_ and change_ methods edit that reloaded DataSet in
' place, and each change_ method first checks ATD.com.m_IsTestSaved.
Imports Emax

''' <summary>
''' Implements ISaveData so callers can save an inrush test through the same Save signature used for
''' other test kinds; every method here reads its input from the ATD property.
''' </summary>
Public Class SaveInRushData
    Implements ISaveData
    ''' <summary>
    ''' Shared source of all input: inrush capture values, the common test context in ATD.com, and
    ''' the UI and PDO references. Save also writes back into ATD.com, replacing the template and
    ''' the test DataSet.
    ''' </summary>
    Public Property ATD() As ZenroLin.belmemex.emax.ActiveTestData

    ''' <summary>
    ''' Only stores the reference; nothing is read or validated until Save or an Update_ method
    ''' runs, so ATD must be fully populated by then.
    ''' </summary>
    Sub New(ByRef atd As ZenroLin.belmemex.emax.ActiveTestData)
        Me.ATD = atd
    End Sub

    ''' <summary>
    ''' Returns True only when every step through the reload of m_TestDataDataSet completes. Any
    ''' exception is shown through Debug.DisplayError, and the function then ends without a Return,
    ''' so VB yields False. The helper fills rethrow into this handler. When save_test is False, the
    ''' DataSet is still filled, stored as the template and the test data reloaded, but createTest
    ''' is not called. pdo_obj replaces ATD's PDO reference when given.
    ''' </summary>
    Public Function Save(Optional ByVal fill_dataset_only As Boolean = False, Optional ByVal pdo_obj As Object = Nothing, Optional save_test As Boolean = True) As Boolean Implements ISaveData.Save

        Try

            Dim is_eam As Boolean = False

            ' RMSData arrives as a plain Array whose element type depends on the capture. Integer
            ' samples are widened to Double here so the rest of Save handles one type. Any other
            ' element type fails the cast on the Else branch, and Save returns False.
            Dim rms_data As Array = ATD.inrush.RMSData
            Dim adjusted_data_temp() As Double

            If TypeOf rms_data Is Integer() Then
                Dim int_data() As Integer = CType(rms_data, Integer())
                adjusted_data_temp = Array.ConvertAll(int_data, Function(x) CDbl(x))
            Else
                adjusted_data_temp = CType(ATD.inrush.RMSData, Double())
            End If

            ' Values acquired from clsCom class
            Dim gmt_test_date_time = ATD.com.m_GMTTestDateTime
            Dim asset_uuid = ATD.com.m_AssetUUID
            Dim asset_org_site As String = ATD.com.m_AssetOrgSite


            Dim asset_section_id As Integer = ATD.com.m_BelmemexAssetSectionId
            Dim technology_class_name As String = ATD.com.m_BelmemexTechClassName
            Dim technology_class_id As Integer = ATD.com.m_BelmemexTechClassId
            Dim test_type_id As Integer = ATD.com.m_TestTypeId
            Dim location_item_id As Integer = ATD.com.m_testLocItemID
            Dim is_baseline As Integer = ATD.com.m_isBaseline

            Dim pdo_datasource As Object
            ' Works on a copy so the stored template stays as it was if any later step throws; the
            ' copy replaces it only after createTest succeeds.
            Dim test_data_template_dataset As DataSet = ATD.com.m_TestDataTemplate.Copy

            ' An explicitly supplied PDO object wins. Otherwise the one held by ATD is used for
            ' both createTest and the reload at the end.
            If (pdo_obj Is Nothing) Then
                pdo_datasource = ATD.GetPDORef
            Else
                pdo_datasource = pdo_obj
            End If

            ' A missing UI reference is the only thing that marks the save as EAM here. The flag
            ' only reaches FillInRushDynamicData, whose continuous-capture branch sets it True
            ' anyway.
            Dim ui As Object = ATD.GetUIRef

            If ui Is Nothing Then
                is_eam = True
            End If

            ' Equals the upper bound of the source array, so the Single array below has the same
            ' length. For 1000 samples the value is 999, giving indices 0 to 999.
            Dim N_minus_One As Integer = UBound(adjusted_data_temp) + 1 - 1

            ' Narrowed to Single because that selects the Single() overload of
            ' FillInRushDynamicData. An empty source gives an upper bound of -1, so the array is
            ' empty and the loop does not run.
            Dim adjusted_data(N_minus_One) As Single

            For i As Integer = 0 To N_minus_One
                adjusted_data(i) = CSng(adjusted_data_temp(i + 0))
            Next

            ' Must run before the fill steps, so that point captures lose their unused channel
            ' rows from every table before values are written into the copy.
            CleanForCaptureType(test_data_template_dataset)

            ' FillGMTEvent and FillTestEventData take their event fields from ATD.com rather than
            ' the locals read above.
            FillGMTEvent(test_data_template_dataset, ATD.com)

            Dim node As Object = Nothing
            ' With no UI, reading ui.activeselection throws, and the handler leaves node as
            ' Nothing. A missing or empty hardware selection is then passed on as Nothing instead
            ' of stopping the save.
            Try
                If ui.activeselection.hardware IsNot Nothing Then
                    node = ATD.GetUIRef.activeselection.hardware

                End If
            Catch ex As Exception
                node = Nothing
            End Try

            FillTestEventData(test_data_template_dataset, ATD.com, node)


            ' Uses the time, asset UUID and org site captured at the start of Save, so every row
            ' in the event numeric table carries the same keys as the reload below.
            FillInRushTestEventNumData(test_data_template_dataset, gmt_test_date_time, asset_uuid, asset_org_site)

            ' adjusted_data is used only when the capture type is point. The continuous branch
            ' reads its channels from ATD.inrush itself.
            FillInRushDynamicData(test_data_template_dataset, adjusted_data, is_eam)

            FillInRushScalarData(test_data_template_dataset)

            ' Runs after all raw data has been written, so every raw array placed by
            ' FillInRushDynamicData is included in the Base64 conversion.
            Dim math_calls As New EmaxCalculations
            math_calls.ConvertRawBinaryToBase64(test_data_template_dataset)

            ' The template must contain this table: Tables with an unknown name returns Nothing,
            ' and the call would then throw and make Save return False.
            test_data_template_dataset.Tables("q_belmemex_spa_peak").AcceptChanges()


            ' Arguments left out of createTest take that method's own defaults. The explicit False
            ' is the fourth argument.
            If save_test = True Then
                pdo_datasource.createTest(test_data_template_dataset, , , False)
            End If

            ' The filled copy becomes the template, so a later Save starts from a template whose
            ' point-capture rows have already been removed.
            ATD.com.m_TestDataTemplate = test_data_template_dataset

            ' The start and end of the time range are both the test's GMT time, which selects the
            ' single test just created. The change_ methods later edit this reloaded DataSet.
            ATD.com.m_TestDataDataSet = pdo_datasource.getBelmeMexTestDataDataSet(ATD.com.m_AssetOrgSite, ATD.com.m_AssetUUID, ATD.com.m_BelmemexAssetSectionId, ATD.com.m_TestTypeId, ATD.com.m_GMTTestDateTime, ATD.com.m_GMTTestDateTime, False)
            Return True


        Catch ex As Exception
            ' Shows the error and falls through, so the function returns its default False.
            ' ATD.com keeps whatever was assigned before the failure.
            Debug.DisplayError(ex)

        End Try

    End Function

    ''' <summary>
    ''' Removes rows whose belmemex_mloc_type_id is one of the listed channels from every table that
    ''' has that column, but only for point captures. AcceptChanges always runs, so the removals,
    ''' and any earlier pending edits, count as committed. Errors are only displayed, not rethrown,
    ''' so Save carries on with a partly cleaned copy.
    ''' </summary>
    Private Sub CleanForCaptureType(ByRef test_data_template_dataset As DataSet)
        Try
            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.point Then
                ' These 22 channels cover voltage and EU scale factors, the six adjusted peak
                ' currents, the six user-selected channels, the six RMS channels and the current
                ' offset. None of them is written by the point-capture path of the fill methods.
                Dim mloc_type_id_erase() As Integer = {ZenroLin.CHANNEL_NAME.PHASE_A_VOLTS, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_A,
                                                       ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_B, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_C,
                                                       ZenroLin.CHANNEL_NAME.IC_P1_CH1_Peak_Cur, ZenroLin.CHANNEL_NAME.IC_P1_CH7_Peak_Cur,
                                                       ZenroLin.CHANNEL_NAME.IC_P1_CH10_Peak_Cur, ZenroLin.CHANNEL_NAME.IC_P1_CH4_Peak_Cur,
                                                       ZenroLin.CHANNEL_NAME.IC_P1_CH6_Peak_Cur, ZenroLin.CHANNEL_NAME.IC_P1_CH9_Peak_Cur,
                                                       ZenroLin.CHANNEL_NAME.PHASE_A_CURR, ZenroLin.CHANNEL_NAME.VOLTS, ZenroLin.CHANNEL_NAME.RPM,
                                                       ZenroLin.CHANNEL_NAME.PHASE_SENSOR, ZenroLin.CHANNEL_NAME.PHASE_GATE, ZenroLin.CHANNEL_NAME.PHASE_REFERENCE,
                                                       ZenroLin.CHANNEL_NAME.VCUR0, ZenroLin.CHANNEL_NAME.VCUR1, ZenroLin.CHANNEL_NAME.VCPK0,
                                                       ZenroLin.CHANNEL_NAME.VCUR3, ZenroLin.CHANNEL_NAME.VCPK1, ZenroLin.CHANNEL_NAME.IND_OFFSET
                                                      }

                ' Builds one DataTable.Select filter by joining one equality per id with OR. Two
                ' ids a and b give belmemex_mloc_type_id='a' OR belmemex_mloc_type_id='b'.
                Dim str As String = ""

                For i As Integer = 0 To mloc_type_id_erase.Length - 1

                    str = str & String.Format("belmemex_mloc_type_id='{0}'", mloc_type_id_erase(i))

                    If i <> mloc_type_id_erase.Length - 1 Then str = str & " OR "

                Next
                ' Tables without the belmemex_mloc_type_id column are skipped, because Select
                ' would fail on a filter naming a column that is missing.
                For Each t As DataTable In test_data_template_dataset.Tables

                    If t.Columns.Contains("belmemex_mloc_type_id") Then
                        ' Select returns a separate array, so removing its rows below does not
                        ' disturb the collection being iterated.
                        Dim R() As DataRow = t.Select(str)

                        For e As Integer = 0 To R.Length - 1
                            t.Rows.Remove(R(e))

                        Next

                    End If

                Next

            End If

            test_data_template_dataset.AcceptChanges()

        Catch ex As Exception
            Debug.DisplayError(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the inrush settings into belmemex_test_event_num_data, then stamps every row of that
    ''' table with the test's GMT time, asset UUID and org site. Any failure is rethrown to Save;
    ''' Throw ex restarts the stack trace at this line.
    ''' </summary>
    Private Sub FillInRushTestEventNumData(ByRef test_data_template_dataset As DataSet, gmt_test_date_time As String, asset_uuid As String, asset_org_site As String)

        Try
            Dim table_name As String = "belmemex_test_event_num_data"
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_DATA_SAMPLE_FREQUENCY, ATD.inrush.SampFreq)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.DL_SAMPLE_COUNT, ATD.inrush.SampNum)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_CARR_DETECTION_FREQ, ATD.inrush.CarrierFreq)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.SELECTED_CHANNEL, ATD.inrush.Channel)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_A, ATD.inrush.CurrentScaleFactorA)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_B, ATD.inrush.CurrentScaleFactorB)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_C, ATD.inrush.CurrentScaleFactorC)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.CAPTURE_LENGTH, ATD.inrush.CaptureLength)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.PROBE_SELECTOR, ATD.inrush.ProbeSetting)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.CURRENT_TRANSFORMER_RATIO, ATD.inrush.CurrentTransformer)

            ' These three voltage scale factors are written for every capture type. For point
            ' captures, CleanForCaptureType has already removed these channels' rows.
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_A, ATD.inrush.VoltageScaleFactorA)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_B, ATD.inrush.VoltageScaleFactorB)
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_C, ATD.inrush.VoltageScaleFactorC)


            ' TEST_TYPE is 1 for point capture, 6 for mcm, and stays 0 for any other capture type.
            Dim t_val As Integer = 0

            Select Case ATD.inrush.CaptureType
                Case ZenroLin.belmemex.emax.eInRushCaptureType.point
                    t_val = 1
                Case ZenroLin.belmemex.emax.eInRushCaptureType.mcm
                    t_val = 6
            End Select

            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.TEST_TYPE, t_val)

            ' Only mcm captures get the potential transformer, phase configuration, phase angle
            ' and missing-currents values. The voltage scale factors are written a second time
            ' with the same values.
            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.mcm Then
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.PHASE_A_VOLTS, ATD.inrush.PotentialTransformer)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_A, ATD.inrush.VoltageScaleFactorA)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_B, ATD.inrush.VoltageScaleFactorB)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.EU_SCALE_FACTOR_C, ATD.inrush.VoltageScaleFactorC)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_PHASE_CONFIG, ATD.inrush.PhaseConfiguration)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_PHASE_ANGLE, ATD.inrush.PhaseAngle)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_MISSING_CURRENTS, ATD.inrush.MissingCurrents)
            Else

            End If


            ' Runs after every SetDataValue call, so rows for all the channels above receive the
            ' same three key values.
            For Each r As DataRow In test_data_template_dataset.Tables(table_name).Rows
                r("gmt_event") = gmt_test_date_time
                r("asset_UUID") = asset_uuid
                r("asset_org_site") = asset_org_site

            Next


        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Fills mevent_num_data with start amplitude, duration, start time and adjusted peak currents,
    ''' then sets the class and tech type on every row. Failures are rethrown to Save.
    ''' </summary>
    Private Sub FillInRushScalarData(ByRef test_data_template_dataset As DataSet)

        Try
            Dim table_name As String = "mevent_num_data"

            ' A zero StartAmp or Duration, or a StartTime of -1, is not written as a value.
            ' Instead, the SetDataValue call takes three trailing arguments of 1.
            If ATD.inrush.StartAmp = 0 Then
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_STARTAMP, 1, 1, 1)
            Else
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_STARTAMP, ATD.inrush.StartAmp)
            End If
            If ATD.inrush.Duration = 0 Then
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_DURATION, 1, 1, 1)
            Else
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_DURATION, ATD.inrush.Duration)
            End If
            If ATD.inrush.StartTime = -1 Then
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_START_TIME, 1, 1, 1)
            Else
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.INR_START_TIME, ATD.inrush.StartTime)
            End If

            ' Adjusted peak index 1 is always written to CH1. The mcm branch maps the others in
            ' index order: 0 to CH4, 2 to CH6, 3 to CH7, 4 to CH9 and 5 to CH10. A point capture
            ' therefore needs at least two entries in AdjustedChannelPeaks.
            SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH1_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(1).Value)
            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.mcm Then
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH4_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(0).Value)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH6_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(2).Value)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH7_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(3).Value)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH9_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(4).Value)
                SetDataValue(test_data_template_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH10_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(5).Value)
            End If


            ' Applied after the channel values, so every row of the table, including rows written
            ' above, gets class type 2 and the tech type derived from the UI reference.
            For Each r As DataRow In test_data_template_dataset.Tables(table_name).Rows
                r("lc_belmemex_class_type_id") = 2
                r("lc_belmemex_tech_type_id") = EmaxTechType.GetTechTypeId(ATD.GetUIRef)
            Next

        Catch ex As Exception
            Throw ex

        End Try


    End Sub
    ''' <summary>
    ''' Single overload, the one Save calls. A point capture stores the given waveform as
    ''' INR_SP_RAW_DATA. Any other capture type stores six user-selected channels and six RMS
    ''' channels. Both paths finish by setting the x-axis fields on every belmemex_sp_raw_data row.
    ''' </summary>
    Private Sub FillInRushDynamicData(ByRef test_data_template_dataset As DataSet, ByVal Phase_1_array() As Single, Optional is_eam As Boolean = False)
        Try

            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.point Then
                'get the spa waveform

                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, Phase_1_array)
                ' For a point capture, the x axis starts at 0 and spans CaptureLength, with
                ' SampNum samples.
                fillSPRawDataXFields(test_data_template_dataset, 0, ATD.inrush.CaptureLength, ATD.inrush.SampNum)

            Else
                ' Continuous data is always written with the EAM flag set, whatever Save passed
                ' in.
                is_eam = True
                ' get the continuous data file


                Select Case ATD.com.m_TestTypeId

                    ' Each test-type case, including Case Else, writes the same twelve channels in
                    ' the same order. UserSelectedData_DataPoints and SixChannelRmsData each need
                    ' six entries.
                    Case BelmemexTestTypes.Electrical
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_A_CURR, ATD.inrush.UserSelectedData_DataPoints(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VOLTS, ATD.inrush.UserSelectedData_DataPoints(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.RPM, ATD.inrush.UserSelectedData_DataPoints(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_SENSOR, ATD.inrush.UserSelectedData_DataPoints(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_GATE, ATD.inrush.UserSelectedData_DataPoints(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_REFERENCE, ATD.inrush.UserSelectedData_DataPoints(5), is_eam)

                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, ATD.inrush.SixChannelRmsData(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.SixChannelRmsData(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, ATD.inrush.SixChannelRmsData(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, ATD.inrush.SixChannelRmsData(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, ATD.inrush.SixChannelRmsData(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, ATD.inrush.SixChannelRmsData(5), is_eam)

                    Case BelmemexTestTypes.Flux
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_A_CURR, ATD.inrush.UserSelectedData_DataPoints(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VOLTS, ATD.inrush.UserSelectedData_DataPoints(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.RPM, ATD.inrush.UserSelectedData_DataPoints(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_SENSOR, ATD.inrush.UserSelectedData_DataPoints(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_GATE, ATD.inrush.UserSelectedData_DataPoints(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_REFERENCE, ATD.inrush.UserSelectedData_DataPoints(5), is_eam)

                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, ATD.inrush.SixChannelRmsData(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.SixChannelRmsData(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, ATD.inrush.SixChannelRmsData(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, ATD.inrush.SixChannelRmsData(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, ATD.inrush.SixChannelRmsData(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, ATD.inrush.SixChannelRmsData(5), is_eam)

                    Case BelmemexTestTypes.Mechanical_Vibration
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_A_CURR, ATD.inrush.UserSelectedData_DataPoints(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VOLTS, ATD.inrush.UserSelectedData_DataPoints(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.RPM, ATD.inrush.UserSelectedData_DataPoints(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_SENSOR, ATD.inrush.UserSelectedData_DataPoints(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_GATE, ATD.inrush.UserSelectedData_DataPoints(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_REFERENCE, ATD.inrush.UserSelectedData_DataPoints(5), is_eam)

                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, ATD.inrush.SixChannelRmsData(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.SixChannelRmsData(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, ATD.inrush.SixChannelRmsData(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, ATD.inrush.SixChannelRmsData(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, ATD.inrush.SixChannelRmsData(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, ATD.inrush.SixChannelRmsData(5), is_eam)


                    Case Else
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_A_CURR, ATD.inrush.UserSelectedData_DataPoints(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VOLTS, ATD.inrush.UserSelectedData_DataPoints(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.RPM, ATD.inrush.UserSelectedData_DataPoints(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_SENSOR, ATD.inrush.UserSelectedData_DataPoints(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_GATE, ATD.inrush.UserSelectedData_DataPoints(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_REFERENCE, ATD.inrush.UserSelectedData_DataPoints(5), is_eam)

                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, ATD.inrush.SixChannelRmsData(0), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.SixChannelRmsData(1), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, ATD.inrush.SixChannelRmsData(2), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, ATD.inrush.SixChannelRmsData(3), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, ATD.inrush.SixChannelRmsData(4), is_eam)
                        SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, ATD.inrush.SixChannelRmsData(5), is_eam)

                End Select


                ' The x axis comes from the user's selection. The sample count is the length of
                ' the first user-selected channel, so all twelve arrays are assumed to share that
                ' length.
                fillSPRawDataXFields(test_data_template_dataset, ATD.inrush.UserSelectedData_Offset, ATD.inrush.UserSelectedData_MaxUnits, CSng(ATD.inrush.UserSelectedData_DataPoints(0).length))

            End If
        Catch ex As Exception
            ' Rethrows so Save's handler reports the failure and returns False.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Integer overload. The point branch passes the Integer waveform straight through. The
    ''' continuous branch converts every Double channel to Integer before storing it. Unlike the
    ''' Single overload, it keeps the caller's is_eam value.
    ''' </summary>
    Private Sub FillInRushDynamicData(ByRef test_data_template_dataset As DataSet, ByVal Phase_1_array() As Integer, Optional is_eam As Boolean = False)
        Try

            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.point Then
                'get the spa waveform

                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, Phase_1_array)
                fillSPRawDataXFields(test_data_template_dataset, 0, ATD.inrush.CaptureLength, ATD.inrush.SampNum)

            Else
                ' get the continuous data file

                Dim adjusted_data_temp() As Double
                Dim pd_data() As Integer

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(0)
                ' CInt rounds to the nearest integer, and halves go to the even neighbour: 2.5
                ' gives 2, 3.5 gives 4 and 2.6 gives 3. A value outside the Int32 range throws
                ' OverflowException, which is rethrown.
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_A_CURR, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(1)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VOLTS, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(2)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.RPM, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(3)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_SENSOR, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(4)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_GATE, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.UserSelectedData_DataPoints(5)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.PHASE_REFERENCE, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(0)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(1)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(2)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(3)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(4)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, pd_data, is_eam)

                adjusted_data_temp = ATD.inrush.SixChannelRmsData(5)
                pd_data = Array.ConvertAll(adjusted_data_temp, New Converter(Of Double, Integer)(Function(x) CInt(x)))
                SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, pd_data, is_eam)

                ' Uses the same x-axis rule as the Single overload: the offset and max units come
                ' from the user's selection, and the sample count from channel 0's length.
                fillSPRawDataXFields(test_data_template_dataset, ATD.inrush.UserSelectedData_Offset, ATD.inrush.UserSelectedData_MaxUnits, CSng(ATD.inrush.UserSelectedData_DataPoints(0).length))



            End If
        Catch ex As Exception
            Throw ex
        End Try


    End Sub
    ''' <summary>
    ''' Writes the same x-axis fields into every row of belmemex_sp_raw_data. Only the offset, max
    ''' units and sample count vary by call. If the table is absent, nothing is written and no error
    ''' is raised.
    ''' </summary>
    Private Sub fillSPRawDataXFields(ByRef template_dataset As DataSet, off_set As Single, max_units As Single, number_of_samples As Single)


        If template_dataset.Tables.Contains("belmemex_sp_raw_data") Then


            For Each r As DataRow In template_dataset.Tables("belmemex_sp_raw_data").Rows
                r("x_eu_db_site") = "0000000000000000"
                r("x_eu_db_id") = 0
                r("x_eu_type_code") = 30
                r("off_units") = off_set
                r("max_units") = max_units
                r("number_of_samples") = number_of_samples
            Next
        End If
    End Sub

    ''' <summary>
    ''' Pushes the current inrush settings into the loaded test DataSet. The order and set of
    ''' updates depend on the capture type. Each change_ call catches its own errors and its result
    ''' is ignored. False is returned only when something outside those handlers throws, such as the
    ''' direct SetRawData calls.
    ''' </summary>
    Public Function Update_InRush_CorrectedDisplay() As Boolean

        Try
            ' A point capture rewrites the single raw waveform. It does not update the potential
            ' transformer or the peak currents.
            If ATD.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.point Then
                change_Inrush_CurrentTransformer()
                change_Inrush_ProbeSettings()
                change_Inrush_SelectedChannel()
                change_Inrush_CurrentScaleFactors()
                change_Inrush_StartAmp()
                change_Inrush_Duration()
                change_Inrush_CurrentOffSet()
                change_Inrush_RawData()
            Else
                ' For other capture types, the potential transformer and all six peaks are updated
                ' as well.
                change_Inrush_CurrentTransformer()
                change_Inrush_PotentialTransformer()
                change_Inrush_PeakAmps()
                change_Inrush_ProbeSettings()
                change_Inrush_SelectedChannel()
                change_Inrush_CurrentScaleFactors()
                change_Inrush_StartAmp()
                change_Inrush_Duration()
                change_Inrush_CurrentOffSet()
                ' These six RMS channels are written directly into q_belmemex_test_raw_data with
                ' the EAM flag False, without the m_IsTestSaved check that the change_ methods
                ' apply.
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.VCUR0, ATD.inrush.SixChannelRmsData(0), False)
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.SixChannelRmsData(1), False)
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.VCUR1, ATD.inrush.SixChannelRmsData(2), False)
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.VCPK0, ATD.inrush.SixChannelRmsData(3), False)
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.VCUR3, ATD.inrush.SixChannelRmsData(4), False)
                SetRawData(ATD.com.m_TestDataDataSet, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.VCPK1, ATD.inrush.SixChannelRmsData(5), False)

            End If
            Return True
        Catch ex As Exception
            Return False

        End Try


    End Function
    ''' <summary>
    ''' Each change_ method follows the same pattern: return False without writing while the test is
    ''' unsaved, otherwise write one setting into the loaded m_TestDataDataSet, and turn any
    ''' exception into False.
    ''' </summary>
    Private Function change_Inrush_CurrentOffSet() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' The offset comes from ATD.RotEval, not from ATD.inrush like the other inrush
            ' settings.
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.IND_OFFSET, ATD.RotEval.Current_OffSet)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Updates only start amplitude, duration and start time. Each call handles its own errors, so
    ''' this returns True unless reaching them throws.
    ''' </summary>
    Public Function Update_InRush_StartUp_Duration() As Boolean

        Try

            change_Inrush_StartAmp()
            change_Inrush_Duration()
            change_Inrush_StartTime()
            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Writes the sample count to the same channel that FillInRushTestEventNumData uses for
    ''' SampNum, but in the loaded q_ table.
    ''' </summary>
    Private Function change_Inrush_SampNum() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.DL_SAMPLE_COUNT, ATD.inrush.SampNum)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes SampFreq to the same channel used for it in FillInRushTestEventNumData.
    ''' </summary>
    Private Function change_Inrush_SampFreq() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.INR_DATA_SAMPLE_FREQUENCY, ATD.inrush.SampFreq)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_ProbeSettings() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.PROBE_SELECTOR, ATD.inrush.ProbeSetting)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes all three current scale factors in one call, so the three values are changed
    ''' together.
    ''' </summary>
    Private Function change_Inrush_CurrentScaleFactors() As Boolean


        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_A, ATD.inrush.CurrentScaleFactorA)

            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_B, ATD.inrush.CurrentScaleFactorB)

            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.INR_SCALE_FACTOR_C, ATD.inrush.CurrentScaleFactorC)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_CurrentTransformer() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.CURRENT_TRANSFORMER_RATIO, ATD.inrush.CurrentTransformer)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_PotentialTransformer() As Boolean


        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.PHASE_A_VOLTS, ATD.inrush.PotentialTransformer)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes into the scalar table. The six peaks map in index order to CH4, CH1, CH6, CH7, CH9
    ''' and CH10, the same mapping FillInRushScalarData uses for mcm captures.
    ''' </summary>
    Private Function change_Inrush_PeakAmps() As Boolean


        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            Dim table_name As String = "q_belmemex_test_scalar_data"
            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH4_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(0).Value)

            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH1_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(1).Value)

            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH6_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(2).Value)

            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH7_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(3).Value)

            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH9_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(4).Value)

            SetDataValue(test_data_dataset, table_name, ZenroLin.CHANNEL_NAME.IC_P1_CH10_Peak_Cur, ATD.inrush.AdjustedChannelPeaks(5).Value)


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_SelectedChannel() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' Writes SelectedChannel, whereas FillInRushTestEventNumData writes the Channel
            ' property under the same channel id.
            SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", ZenroLin.CHANNEL_NAME.SELECTED_CHANNEL, ATD.inrush.SelectedChannel)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_StartAmp() As Boolean

        Try
            ' An unsaved test is still updated when the UI's test history marks it as an EAM test.
            ' If there is no UI reference, this access throws and the method returns False.
            If ATD.com.m_IsTestSaved = False Then
                If ATD.GetUIRef.activeselection.testhistory.eamTest = False Then
                    Return False
                End If

            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' Writes StartAmp as it is, even when zero. FillInRushScalarData instead takes the
            ' three-ones call when StartAmp is zero.
            SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", ZenroLin.CHANNEL_NAME.INR_STARTAMP, ATD.inrush.StartAmp)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Uses the same guard as change_Inrush_StartAmp. Duration is written even when zero.
    ''' </summary>
    Private Function change_Inrush_Duration() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                If ATD.GetUIRef.activeselection.testhistory.eamTest = False Then
                    Return False
                End If

            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", ZenroLin.CHANNEL_NAME.INR_DURATION, ATD.inrush.Duration)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses the same guard again. A StartTime of -1 is written as is, unlike FillInRushScalarData,
    ''' which takes the three-ones call for it.
    ''' </summary>
    Private Function change_Inrush_StartTime() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                If ATD.GetUIRef.activeselection.testhistory.eamTest = False Then
                    Return False
                End If

            End If
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", ZenroLin.CHANNEL_NAME.INR_START_TIME, ATD.inrush.StartTime)


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function change_Inrush_RawData() As Boolean

        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' Writes RMSData as given, with no Integer or Double conversion and no EAM flag, into
            ' the loaded raw-data table.
            SetRawData(test_data_dataset, "q_belmemex_test_raw_data", ZenroLin.CHANNEL_NAME.INR_SP_RAW_DATA, ATD.inrush.RMSData, False)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
