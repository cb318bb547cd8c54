' Turns the active power test in ATD into a test dataset, passes it to the late-bound pdo object
' to store, and later rewrites settings, results and samples in the dataset that pdo returns for
' the stored test. The save path splits the interleaved Int32 samples into six Single channels. It
' then fills the template in a fixed order: event rows, event num settings, raw channel data with
' fixed x fields, and scalar results. Save then converts the raw arrays, calls createTest and
' reloads ATD.com.m_TestDataDataSet, which is the dataset every change_Power_ function edits.
' Those change functions write nothing while ATD.com.m_IsTestSaved is False, so
' Update_Power_CorrectedDisplay has an effect only after a test has been saved and reloaded.
Imports System.Data
Imports ZenroLin
Imports ZenroLin.belmemex.emax

''' <summary>
''' Builds and saves a three-phase power test from ATD, and writes later setting and result
''' changes into the dataset of the test already saved. The numbers passed to DatasetValueSetter
''' are belmemex_mloc_type_id values. The save path and the change path must use the same id for
''' the same quantity, or an edit lands on a different entry than the save wrote.
''' </summary>
Public Class SavePowerData
    Implements ISaveData

    ''' <summary>
    ''' Every method shares this object. Settings, a few results and RawData come from ATD.power,
    ''' while keys, most results (vType), the template and the saved dataset come from ATD.com.
    ''' Values are read at call time, so changes made to ATD after construction reach the next Save
    ''' or change call.
    ''' </summary>
    Property ATD As ActiveTestData

    ''' <summary>
    ''' ByRef on a class-typed parameter would let this constructor reassign the caller's variable.
    ''' Here the parameter is only read, so the instance holds the same object the caller passed.
    ''' </summary>
    Public Sub New(ByRef ATD As ActiveTestData)
        ' Me.ATD is the property. The bare ATD is the parameter, which shadows the property inside
        ' this constructor.
        Me.ATD = ATD
    End Sub

    ''' <summary>
    ''' Returns True when every step completes. After any exception it shows the error through
    ''' Debug.DisplayError and returns False instead of rethrowing. With fill_dataset_only True it
    ''' stops after filling and converting the template, so nothing is stored and m_TestDataDataSet
    ''' keeps its previous value.
    ''' </summary>
    Public Function Save(Optional ByVal fill_dataset_only As Boolean = False, Optional pdo_obj As Object = Nothing, Optional save_test As Boolean = True) As Boolean Implements ISaveData.Save
        Try
            ' RawData is read as frames of six Int32 values per sample, in the order v1, i1, v2,
            ' i2, v3, i3. A Nothing array makes UBound throw, and Save then returns False.
            Dim arr() As Int32 = ATD.power.RawData
            Dim site As String = ATD.com.m_AssetOrgSite
            Dim uuid As String = ATD.com.m_AssetUUID
            Dim gmt As String = ATD.com.m_GMTTestDateTime

            'size the temporary float arrays used to set the dataset.
            Dim tempsize As Int32 = (UBound(arr) + 1) / 6 - 1
            ' tempsize is the last index of each channel array. For example, 12,288 Int32 values
            ' give (12287 + 1) / 6 - 1 = 2047, so each array below holds 2048 samples. The /
            ' operator divides as Double, and the result is rounded into the Int32. An empty
            ' RawData gives UBound -1 and tempsize -1, which produces empty arrays and a loop that
            ' runs zero times.
            Dim temp_raw_v1(tempsize) As Single, temp_raw_i1(tempsize) As Single
            Dim temp_raw_v2(tempsize) As Single, temp_raw_i2(tempsize) As Single
            Dim temp_raw_v3(tempsize) As Single, temp_raw_i3(tempsize) As Single


            'fill the temporary float arrays from between the int32 array.
            For i As Int32 = 0 To tempsize
                ' Frame i starts at index i * 6, so for i = 1 the six channels take arr(6) through
                ' arr(11). Each Int32 widens to Single, which holds integers exactly only up to
                ' 16,777,216 in magnitude; larger samples are rounded to the nearest representable
                ' Single.
                temp_raw_v1(i) = arr(i * 6 + 0)
                temp_raw_i1(i) = arr(i * 6 + 1)
                temp_raw_v2(i) = arr(i * 6 + 2)
                temp_raw_i2(i) = arr(i * 6 + 3)
                temp_raw_v3(i) = arr(i * 6 + 4)
                temp_raw_i3(i) = arr(i * 6 + 5)
            Next

            'clone an instance of the test data dataset template from the dummy database.
            Dim test_data_template_dataset As DataSet = ATD.com.m_TestDataTemplate

            'get the pdo and ui references from the active test data.
            Dim pdo As Object = ATD.GetPDORef
            ' pdo and ui are declared as Object, so createTest, getBelmeMexTestDataDataSet and
            ' ui.activeselection.hardware are bound at run time. A renamed or missing member
            ' fails only when called, inside the Try, and Save then returns False.
            Dim ui As Object = ATD.GetUIRef

            'set the gmt test time into the test_data_template_dataset, populates the data for the q_belmemex_test_event table.
            TestDataFiller.FillGMTEvent(test_data_template_dataset, ATD.com)
            ' activeselection.hardware is late bound and read before any power data is written. If
            ' that member access throws, the remaining fills never run and Save returns False.
            TestDataFiller.FillTestEventData(test_data_template_dataset, ATD.com, ui.activeselection.hardware)

            '=========================================================================================
            'set the event time and etc. to the belmemex_test_event_num_data table so we can retrieve it.
            FillPowerTestEventNumData(test_data_template_dataset, gmt, uuid, site)

            'save the spa level raw data to the dataset.
            FillPowerDynamicData(test_data_template_dataset, temp_raw_v1, temp_raw_i1, temp_raw_v2, temp_raw_i2, temp_raw_v3, temp_raw_i3, Nothing)

            'set scalar data to the mevent_num_data table.
            FillPowerScalarData(test_data_template_dataset)

            'convert raw arrays in dataset to base64 fields.
            Dim ec As New EmaxCalculations
            ' Runs only after every fill, so the raw arrays FillPowerDynamicData has just set are
            ' the ones it works on. SaveContinuousPowerTest and change_Power_RawData do not take
            ' this step.
            ec.ConvertRawBinaryToBase64(test_data_template_dataset)
            ' AcceptChanges marks every q_belmemex_spa_peak row Unchanged and drops its
            ' original values. Change tracking then no longer reports those rows as added or
            ' modified.
            test_data_template_dataset.Tables("q_belmemex_spa_peak").AcceptChanges()

            ' Everything below needs pdo and a stored test, so it runs only when fill_dataset_only
            ' is False. On the dataset-only path the filled template is the only result, and True
            ' is returned without a createTest call.
            If fill_dataset_only = False Then
                If save_test Then
                    ' With save_test True, createTest gets the dataset, two omitted optional
                    ' arguments and False in its fourth position. With save_test False it gets
                    ' only the dataset and its own defaults. Both late-bound calls pass the same
                    ' filled template.
                    pdo.createTest(test_data_template_dataset, , , False)
                Else
                    pdo.createTest(test_data_template_dataset)
                End If

                ' Reloads the stored test by site, UUID, section id and test type id, with the
                ' same GMT time in both time positions and False last. The change_Power_ functions
                ' write into this dataset. If this call throws, Save returns False and
                ' m_TestDataDataSet still holds whatever it held before, so later edits go there.
                ATD.com.m_TestDataDataSet = pdo.getBelmeMexTestDataDataSet(ATD.com.m_AssetOrgSite,
                                                                       ATD.com.m_AssetUUID,
                                                                       ATD.com.m_BelmemexAssetSectionId,
                                                                       ATD.com.m_TestTypeId,
                                                                       ATD.com.m_GMTTestDateTime,
                                                                       ATD.com.m_GMTTestDateTime,
                                                                       False)
            End If

            Return True

        Catch ex As Exception
            ' DisplayError gets the exception and an empty string, and control then falls through
            ' to Return False.
            Debug.DisplayError(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Follows the same split and fill sequence as Save, with three differences. It always calls
    ''' createTest with only the dataset, it skips the raw-array conversion and the AcceptChanges on
    ''' q_belmemex_spa_peak, and it does not reload m_TestDataDataSet. A later change_Power_ call
    ''' therefore edits the dataset loaded by an earlier Save, if there was one.
    ''' </summary>
    Public Function SaveContinuousPowerTest() As Boolean
        Try
            Dim arr() As Int32 = ATD.power.RawData
            Dim site As String = ATD.com.m_AssetOrgSite
            Dim uuid As String = ATD.com.m_AssetUUID
            Dim gmt As String = ATD.com.m_GMTTestDateTime

            'size the temporary float arrays used to set the dataset.
            Dim tempsize As Int32 = (UBound(arr) + 1) / 6 - 1
            ' Same sizing rule as Save: a RawData of 6 × n values yields n samples in each of the
            ' six channels.
            Dim temp_raw_v1(tempsize) As Single, temp_raw_i1(tempsize) As Single
            Dim temp_raw_v2(tempsize) As Single, temp_raw_i2(tempsize) As Single
            Dim temp_raw_v3(tempsize) As Single, temp_raw_i3(tempsize) As Single


            'fill the temporary float arrays from between the int32 array.
            For i As Int32 = 0 To tempsize
                temp_raw_v1(i) = arr(i * 6 + 0)
                temp_raw_i1(i) = arr(i * 6 + 1)
                temp_raw_v2(i) = arr(i * 6 + 2)
                temp_raw_i2(i) = arr(i * 6 + 3)
                temp_raw_v3(i) = arr(i * 6 + 4)
                temp_raw_i3(i) = arr(i * 6 + 5)
            Next

            'clone an instance of the test data dataset template from the dummy database.
            Dim test_data_template_dataset As DataSet = ATD.com.m_TestDataTemplate

            'get the pdo and ui references from the active test data.
            Dim pdo As Object = ATD.GetPDORef
            ' ui is used only for its late-bound activeselection.hardware member below, so a UI
            ' object without it fails at run time inside the Try.
            Dim ui As Object = ATD.GetUIRef

            'set the gmt test time into the test_data_template_dataset, populates the data for the q_belmemex_test_event table.
            TestDataFiller.FillGMTEvent(test_data_template_dataset, ATD.com)
            TestDataFiller.FillTestEventData(test_data_template_dataset, ATD.com, ui.activeselection.hardware)

            '=========================================================================================
            'set the event time and etc. to the belmemex_test_event_num_data table so we can retrieve it.
            FillPowerTestEventNumData(test_data_template_dataset, gmt, uuid, site)

            'save the spa level raw data to the dataset.
            FillPowerDynamicData(test_data_template_dataset, temp_raw_v1, temp_raw_i1, temp_raw_v2, temp_raw_i2, temp_raw_v3, temp_raw_i3, Nothing)

            'set scalar data to the mevent_num_data table.
            FillPowerScalarData(test_data_template_dataset)

            ' Late bound with the dataset alone. An exception raised by pdo lands in the Catch,
            ' and the method returns False without touching m_TestDataDataSet.
            pdo.createTest(test_data_template_dataset)

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Goes through Save with save_test True, so createTest receives False as its fourth argument.
    ''' The raw rows are filled by the Single overload of FillPowerDynamicData inside Save.
    ''' </summary>
    Public Function SaveDCDriveInput(Optional ByVal fill_dataset_only As Boolean = False) As Boolean
        Return Save(fill_dataset_only, Nothing, True)
    End Function

    ''' <summary>
    ''' Makes the same Save call as SaveDCDriveInput, so a DC power save builds the same dataset and
    ''' issues the same createTest call.
    ''' </summary>
    Public Function SaveDCPower(Optional ByVal fill_dataset_only As Boolean = False) As Boolean
        Return Save(fill_dataset_only, Nothing, True)
    End Function

    ''' <summary>
    ''' Writes the test settings into belmemex_test_event_num_data and then stamps the key
    ''' columns on every row. Exceptions are rethrown to the caller, and Save turns them into a
    ''' False result.
    ''' </summary>
    Public Sub FillPowerTestEventNumData(
       test_data_template_dataset As DataSet,
       gmt_test_date_time As String,
       asset_uuid As String,
       asset_org_site As String)

        Try
            'set the gmt test time into the test_data_template_dataset, populates the data for the belmemex_test_event_num_data table.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 97, ATD.power.PotentialTransformer, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 98, ATD.power.PhaseConfiguration, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 99, ATD.power.PhaseAngle, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 100, ATD.power.MissingCurrents, 0, 0)
            Debug.WriteLine("Filled clsSaveData FillPowerTestEventNumData, missing current: " & ATD.power.MissingCurrents)
            ' The scale-factor ids for each phase are not consecutive: voltage A, B and C use 102,
            ' 164 and 165, and current A, B and C use 94, 162 and 163.
            ' change_Power_CurrentVoltageScaleFactors repeats exactly these six ids with the same
            ' sources.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 102, ATD.power.VoltageScaleFactorA, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 164, ATD.power.VoltageScaleFactorB, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 165, ATD.power.VoltageScaleFactorC, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 91, ATD.power.ProbeSetting, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 93, ATD.power.CurrentTransformer, 0, 0)
            ' Sample frequency goes to 58 and sample count to 45, the ids that
            ' change_Power_SampFreq and change_Power_SampNum reuse.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 58, ATD.power.SampFreq, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 45, ATD.power.SampNum, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 10, ATD.power.CarrierFreq, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 101, ATD.power.PhaseRotationSeq, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 94, ATD.power.CurrentScaleFactorA, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 162, ATD.power.CurrentScaleFactorB, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 163, ATD.power.CurrentScaleFactorC, 0, 0)
            ' The voltage offset is written to 175 and the current offset to 174. This pairing
            ' must stay matched with change_Power_VoltageOffSet and change_Power_CurrentOffSet.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 175, ATD.power.Voltage_OffSet, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 174, ATD.power.Current_OffSet, 0, 0)

            Dim rows As IEnumerator
            ' The key columns are stamped after the eighteen value writes. Every row in the table,
            ' whether set just now or already in the template, then carries this test's GMT time,
            ' UUID and site.
            rows = test_data_template_dataset.Tables("belmemex_test_event_num_data").Rows.GetEnumerator
            ' Assigning fields while enumerating Rows is allowed, but adding or removing rows
            ' inside this loop would invalidate the enumerator.
            Do While rows.MoveNext()
                Dim dr As DataRow
                dr = rows.Current
                dr("gmt_event") = gmt_test_date_time
                dr("asset_UUID") = asset_uuid
                dr("asset_org_site") = asset_org_site
            Loop

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Writes each calculated result into mevent_num_data under its belmemex_mloc_type_id, then
    ''' tags every row of that table with the three-phase class and a tech type. Most values come
    ''' from ATD.com.vType. Percent full-load HP and amp, estimated speed and differential current
    ''' come from ATD.power.
    ''' </summary>
    Public Sub FillPowerScalarData(ByRef test_data_template_dataset As DataSet)
        Try

            ' ret and intDefThresh are the last two SetDataValue arguments for the five
            ' efficiency-to-torque results and for percent FLA. ret becomes 1 when the value is
            ' zero or negative and is set back to 0 after each use, so one flag never carries into
            ' the next write.
            Dim ret As Int16 = 0
            Dim intDefThresh As Int16 = 2

            '========================================================================================================================
            'set the value for voltage LtL, LtL crest, THD, Reactance and Impedence.
            'Channel 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 87, ATD.com.vType.VoltLtLFundRMS1_0, 0, 0)
            ' change_Power_ResultsArrayData writes every id in this method again, in the same
            ' order, with the same source member, into q_belmemex_test_scalar_data. Adding or
            ' renumbering an id here needs the matching line there, or an edit after saving
            ' updates a different entry.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 156, ATD.com.vType.VoltLtLFundRMS2_4, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 155, ATD.com.vType.VoltLtLFundRMS3_8, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 9, ATD.com.vType.VoltLtLFundRMSavg_12, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 82, ATD.com.vType.VoltLtLFundRMSImbal_13, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 44, ATD.com.vType.VoltUnbalDeratFact_15, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 85, ATD.com.vType.VoltLtLCrest1_2, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 154, ATD.com.vType.VoltLtLCrest2_6, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 153, ATD.com.vType.VoltLtLCrest3_10, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 86, ATD.com.vType.VoltLtLTHD1_3, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 158, ATD.com.vType.VoltLtLTHD2_7, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 157, ATD.com.vType.VoltLtLTHD3_11, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 33, ATD.com.vType.HarmonicVoltageFactor_14, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 43, ATD.com.vType.HarmonicDeratingFactor_16, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 79, ATD.com.vType.VoltLtNFundRMS1_17, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 149, ATD.com.vType.VoltLtNFundRMS2_21, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 150, ATD.com.vType.VoltLtNFundRMS3_25, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 8, ATD.com.vType.VoltLtNFundRMSavg_29, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 81, ATD.com.vType.VoltLtNFundRMSImbal_30, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 78, ATD.com.vType.VoltLtNCrest1_19, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 147, ATD.com.vType.VoltLtNCrest2_23, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 148, ATD.com.vType.VoltLtNCrest3_27, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 80, ATD.com.vType.VoltLtNTHD1_20, 0, 0)
            ' Ids 80 and 205 both receive VoltLtNTHD1_20, so the two entries hold the same value.
            ' The results rewrite keeps the same pairing.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 205, ATD.com.vType.VoltLtNTHD1_20, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 151, ATD.com.vType.VoltLtNTHD2_24, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 152, ATD.com.vType.VoltLtNTHD3_28, 0, 0)

            'Channel 2
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 16, ATD.com.vType.CurrentFundRMS1_31, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 121, ATD.com.vType.CurrentFundRMS2_35, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 122, ATD.com.vType.CurrentFundRMS3_39, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 6, ATD.com.vType.CurrentFundRMSavg_43, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 19, ATD.com.vType.CurrentFundRMSImbal_47, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 18, ATD.com.vType.CurrentCrest1_33, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 125, ATD.com.vType.CurrentCrest2_37, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 126, ATD.com.vType.CurrentCrest3_41, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 17, ATD.com.vType.CurrentTHD1_34, 0, 0)
            ' Ids 200, 201, 123 and 124 take the THD values of phases 2, 1, 2 and 3 in that order.
            ' change_Power_ResultsArrayData uses the same pairing.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 200, ATD.com.vType.CurrentTHD2_38, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 201, ATD.com.vType.CurrentTHD1_34, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 123, ATD.com.vType.CurrentTHD2_38, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 124, ATD.com.vType.CurrentTHD3_42, 0, 0)

            '========================================================================================================================
            'set the value for voltage power, VA, VAR and PF.
            'Channel 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 53, ATD.com.vType.KW_Phase1_57, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 141, ATD.com.vType.KW_Phase2_61, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 142, ATD.com.vType.KW_Phase3_65, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 69, ATD.com.vType.KW_PhaseTotal_69, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 52, ATD.com.vType.KVAR_Phase1_58, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 139, ATD.com.vType.KVAR_Phase2_62, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 140, ATD.com.vType.KVAR_Phase3_66, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 68, ATD.com.vType.KVAR_PhaseTotal_70, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 51, ATD.com.vType.KVA_Phase1_59, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 137, ATD.com.vType.KVA_Phase2_63, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 138, ATD.com.vType.KVA_Phase3_67, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 67, ATD.com.vType.KVA_PhaseTotal_71, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 54, ATD.com.vType.PF_Phase1_60, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 143, ATD.com.vType.PF_Phase2_64, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 144, ATD.com.vType.PF_Phase3_68, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 70, ATD.com.vType.PF_PhaseAverage_72, 0, 0)

            '========================================================================================================================
            'set the value for efficiency, horsepower and speed.
            If ATD.com.vType.ApproxEfficiency_77 <= 0.0 Then ret = 1
            ' Example: with ApproxEfficiency_77 = 0 the test above sets ret to 1, so the call
            ' passes 1 and 2. With 91.5, ret stays 0 and the call passes 0 and 2. intDefThresh
            ' goes with these flagged writes even when ret is 0.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 27, ATD.com.vType.ApproxEfficiency_77, ret, intDefThresh)
            ' Resets ret before the next test. Without it, a zero efficiency would also flag
            ' output HP.
            ret = 0
            If ATD.com.vType.OutputHP_78 <= 0.0 Then ret = 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 47, ATD.com.vType.OutputHP_78, ret, intDefThresh)
            ret = 0
            ' Percent full-load HP and speed are read from ATD.power rather than vType.
            ' change_Power_PercentFullLoadHP and change_Power_EstimatedSpeed later rewrite ids 108
            ' and 109 from these same members, but with 0, 0.
            If ATD.power.PercentFullLoadHP <= 0.0 Then ret = 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 108, ATD.power.PercentFullLoadHP, ret, intDefThresh)
            ret = 0
            If ATD.power.EstimatedSpeed <= 0.0 Then ret = 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 109, ATD.power.EstimatedSpeed, ret, intDefThresh)
            ret = 0
            ' Torque id 110 is read from vType here, and change_Power_EstimatedTorque rewrites it
            ' from the same member.
            If ATD.com.vType.EstimatedTorqueOutput_107 <= 0.0 Then ret = 1
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 110, ATD.com.vType.EstimatedTorqueOutput_107, ret, intDefThresh)
            ret = 0

            'set the value for impedance and reactance.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 59, ATD.com.vType.ImpedenceImbalance_101, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 60, ATD.com.vType.ImpSelMag_Pos_93, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 62, ATD.com.vType.ImpSelMag_Neg_97, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 61, ATD.com.vType.ImpSelMag_Zero_89, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 41, ATD.com.vType.ImpMutMag_Pos_95, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 40, ATD.com.vType.ImpMutMag_Neg_99, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 42, ATD.com.vType.ImpMutMag_Zero_91, 0, 0)

            '========================================================================================================================
            'set the value for sequence voltages and currents.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 76, ATD.com.vType.VoltLtLPos_48, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 75, ATD.com.vType.VoltLtLNeg_49, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 77, ATD.com.vType.VoltLtLZero_50, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 73, ATD.com.vType.VoltLtNPos_51, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 72, ATD.com.vType.VoltLtNNeg_52, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 74, ATD.com.vType.VoltLtNZero_53, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 21, ATD.com.vType.CurrentPos_54, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 20, ATD.com.vType.CurrentNeg_55, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 22, ATD.com.vType.CurrentZero_56, 0, 0)

            '========================================================================================================================
            'set the value for percent FLA.
            If ATD.power.PercentFullLoadAmp <= 0.0 Then ret = 1
            ' ret was reset to 0 after the torque write, so only PercentFullLoadAmp decides this
            ' flag. For example, 0.0 gives ret 1, and 37.2 leaves it 0.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 2, ATD.power.PercentFullLoadAmp, ret, intDefThresh)
            ' Clears the flag again, so ret starts at 0 for any flagged write added below.
            ret = 0
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 111, ATD.com.vType.currentzero, 0, 0)

            '========================================================================================================================
            'set the value for reference type.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 168, ATD.com.vType.VoltLtLTotRMS1_1, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 169, ATD.com.vType.CurrentTotRMS1_32, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 170, ATD.com.vType.CurrentTotRMS2_36, 0, 0)
            ' DifferentialCurrent is the only value in this block read from ATD.power; the other
            ' three come from vType.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 171, ATD.power.DifferentialCurrent, 0, 0)

            Dim rows As IEnumerator
            rows = test_data_template_dataset.Tables("mevent_num_data").Rows.GetEnumerator
            Do While rows.MoveNext()
                Dim dr As DataRow
                dr = rows.Current

                ' Set on every row of mevent_num_data, including rows the template held before
                ' these writes.
                dr("lc_belmemex_class_type_id") = BelmemexClassTypes.THREE_PHASE

                Try
                    ' GetTechTypeId is called once per row with the UI reference. When it throws,
                    ' that row gets ALTERNATING_CURRENT_POWER and the loop goes on, so a failing
                    ' lookup does not abort the fill or reach Save's Catch.
                    dr("lc_belmemex_tech_type_id") = EmaxTechType.GetTechTypeId(ATD.GetUIRef)

                Catch ex As Exception
                    dr("lc_belmemex_tech_type_id") = BelmemexTechTypes.ALTERNATING_CURRENT_POWER

                End Try
            Loop

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Writes the six Single channel arrays into belmemex_sp_raw_data under their ids, then sets
    ''' the fixed x fields on every row. The dataset and arrays are declared ByRef, but this method
    ''' only passes them on and reassigns none of them. Save and SaveContinuousPowerTest reach this
    ''' overload by passing Nothing as the eighth argument.
    ''' </summary>
    Public Sub FillPowerDynamicData(
       ByRef test_data_template_dataset As DataSet,
       ByRef temp_raw_v1() As Single,
       ByRef temp_raw_i1() As Single,
       ByRef temp_raw_v2() As Single,
       ByRef temp_raw_i2() As Single,
       ByRef temp_raw_v3() As Single,
       ByRef temp_raw_i3() As Single,
       Optional force_belmemex_mloc_type_id As Dictionary(Of Int32, Single()) = Nothing)

        Try
            ' Voltage channels go to 84, 159 and 160, and current channels to 23, 127 and 128.
            ' change_Power_RawData uses the same ids for q_belmemex_test_raw_data. The last
            ' argument is False for every channel.
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 84, temp_raw_v1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 159, temp_raw_v2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 160, temp_raw_v3, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, temp_raw_i1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, temp_raw_i2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, temp_raw_i3, False)

            ' Runs after the six writes, so the x fields apply to every row those writes leave in
            ' the table.
            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Makes the same six writes with the same ids as the Single overload of FillPowerDynamicData,
    ''' without the optional dictionary argument, and then sets the same x fields.
    ''' </summary>
    Public Sub FillPowerDynamicData_DriveInput(
       ByRef test_data_template_dataset As DataSet,
       ByRef temp_raw_v1() As Single,
       ByRef temp_raw_i1() As Single,
       ByRef temp_raw_v2() As Single,
       ByRef temp_raw_i2() As Single,
       ByRef temp_raw_v3() As Single,
       ByRef temp_raw_i3() As Single)

        Try
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 84, temp_raw_v1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 159, temp_raw_v2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 160, temp_raw_v3, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, temp_raw_i1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, temp_raw_i2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, temp_raw_i3, False)

            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Double overload with the same ids. Because the dataset parameter is typed as DataSet, the
    ''' SetRawData overload is chosen at compile time from the Double() element type.
    ''' </summary>
    Public Sub FillPowerDynamicData(
       ByRef test_data_template_dataset As DataSet,
       ByRef temp_raw_v1() As Double,
       ByRef temp_raw_i1() As Double,
       ByRef temp_raw_v2() As Double,
       ByRef temp_raw_i2() As Double,
       ByRef temp_raw_v3() As Double,
       ByRef temp_raw_i3() As Double)
        Try
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 84, temp_raw_v1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 159, temp_raw_v2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 160, temp_raw_v3, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, temp_raw_i1, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, temp_raw_i2, False)
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, temp_raw_i3, False)

            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Int32 overload, so callers holding samples in their original integer type skip the Single
    ''' conversion that Save performs. It writes the same ids and x fields as the other overloads.
    ''' </summary>
    Public Sub FillPowerDynamicData(
       ByRef TestDataTemplate As DataSet,
       ByRef temp_raw_v1() As Int32,
       ByRef temp_raw_i1() As Int32,
       ByRef temp_raw_v2() As Int32,
       ByRef temp_raw_i2() As Int32,
       ByRef temp_raw_v3() As Int32,
       ByRef temp_raw_i3() As Int32)

        Try
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 84, temp_raw_v1, False)
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 159, temp_raw_v2, False)
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 160, temp_raw_v3, False)
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 23, temp_raw_i1, False)
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 127, temp_raw_i2, False)
            DatasetValueSetter.SetRawData(TestDataTemplate, "belmemex_sp_raw_data", 128, temp_raw_i3, False)

            fillSPRawDataXFields(TestDataTemplate)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the same fixed x values in every row of belmemex_sp_raw_data, and does nothing
    ''' when the table is absent. Only the template fill path calls this; change_Power_RawData
    ''' writes the arrays alone.
    ''' </summary>
    Private Sub fillSPRawDataXFields(ByRef template_dataset As DataSet)
        ' The Contains check lets a template without this table pass through untouched. Indexing a
        ' missing table by name returns Nothing, and the next member access would throw.
        If template_dataset.Tables.Contains("belmemex_sp_raw_data") Then
            Dim x_rows As IEnumerator = template_dataset.Tables("belmemex_sp_raw_data").Rows.GetEnumerator()
            Do While (x_rows.MoveNext())
                Dim x_dr As DataRow = x_rows.Current
                x_dr("x_eu_db_site") = "0000000000000000"
                x_dr("x_eu_db_id") = 0
                x_dr("x_eu_type_code") = 30
                x_dr("off_units") = 0
                x_dr("max_units") = 0.166666239500046
                x_dr("number_of_samples") = 2048
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Pushes current ATD values into the saved test's dataset: settings first, then results, then
    ''' samples. Each change function's Boolean is discarded, so the result is True even when the
    ''' test is not saved and nothing is written. False comes only from an exception escaping a
    ''' change function, for example while an ATD value is read before ChangeEventNumData's Try. No
    ''' pdo call is made, so the edits stay in m_TestDataDataSet.
    ''' </summary>
    Public Function Update_Power_CorrectedDisplay() As Boolean
        Try

            'update the sample number
            change_Power_SampNum()

            'update the sample frequency.
            change_Power_SampFreq()

            'update the current transformer.
            change_Power_CurrentTransformer()

            'update the probe scale factor.
            change_Power_ProbeSettings()

            'update the current/voltage scale factor.
            change_Power_CurrentVoltageScaleFactors()

            'update the estimated speed
            change_Power_EstimatedSpeed()

            'update the estimated torque
            change_Power_EstimatedTorque()

            'update the missing currents
            change_Power_MissingCurrents()

            'update the percent full load HP
            change_Power_PercentFullLoadHP()

            'update the phase angle
            change_Power_PhaseAngle()

            'update the phase configuration
            change_Power_PhaseConfiguration()

            'update the phase rotation sequence
            change_Power_PhaseRotationSeq()

            'update the potential transformer
            change_Power_PotentialTransformer()

            'update the Current Offset
            change_Power_CurrentOffSet()

            'update the Voltage Offset
            change_Power_VoltageOffSet()

            'update the results array data
            change_Power_ResultsArrayData()

            'update the raw data
            change_Power_RawData()

            Return True

        Catch ex As Exception

            ' The exception is dropped without DisplayError, unlike in Save, so a failure shows
            ' only as the False result.
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Writes one value into q_belmemex_test_event_num_data of the saved test's dataset. It
    ''' returns False without writing when the test is not saved, and also when the write
    ''' throws. Because test_data_dataset is declared as Object, the SetDataValue overload is
    ''' chosen at run time from the dataset's actual type.
    ''' </summary>
    Private Function ChangeEventNumData(ByVal belmemex_mloc_type_id As Int32, ByVal value As Object) As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' The target table has the q_ prefix. It is the stored counterpart of
            ' belmemex_test_event_num_data, which FillPowerTestEventNumData fills on the save
            ' path.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_event_num_data", belmemex_mloc_type_id, value, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    Private Function change_Power_CurrentOffSet() As Boolean
        ' Id 174 matches the current-offset write on the save path. The argument is read before
        ' ChangeEventNumData runs, so an exception while reading it falls outside that function's
        ' Try.
        Return ChangeEventNumData(174, ATD.power.Current_OffSet)
    End Function

    Private Function change_Power_VoltageOffSet() As Boolean
        ' Id 175 is the voltage offset, paired with 174 for the current offset, the same
        ' assignment the save path makes.
        Return ChangeEventNumData(175, ATD.power.Voltage_OffSet)
    End Function

    Private Function change_Power_SampNum() As Boolean

        ' Id 45 mirrors the sample-count write on the save path. Only the stored setting changes
        ' here; change_Power_RawData rewrites the channel arrays separately.
        Return ChangeEventNumData(45, ATD.power.SampNum)

    End Function

    Private Function change_Power_SampFreq() As Boolean

        ' Id 58 is the SampFreq id used by FillPowerTestEventNumData.
        Return ChangeEventNumData(58, ATD.power.SampFreq)

    End Function

    Private Function change_Power_ProbeSettings() As Boolean

        ' Id 91 is the ProbeSetting id used by FillPowerTestEventNumData.
        Return ChangeEventNumData(91, ATD.power.ProbeSetting)

    End Function

    Private Function change_Power_CurrentVoltageScaleFactors() As Boolean
        Try

            ' This early check makes the method return False for an unsaved test.
            ' ChangeEventNumData checks again on each call, and its six results are ignored, so
            ' True means only that this check passed and nothing threw here.
            If ATD.com.m_IsTestSaved = False Then Return False
            ChangeEventNumData(94, ATD.power.CurrentScaleFactorA)
            ChangeEventNumData(162, ATD.power.CurrentScaleFactorB)
            ChangeEventNumData(163, ATD.power.CurrentScaleFactorC)

            ChangeEventNumData(102, ATD.power.VoltageScaleFactorA)
            ChangeEventNumData(164, ATD.power.VoltageScaleFactorB)
            ChangeEventNumData(165, ATD.power.VoltageScaleFactorC)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    Private Function change_Power_CurrentTransformer() As Boolean

        ' Id 93 is the CurrentTransformer id on the save path as well.
        Return ChangeEventNumData(93, ATD.power.CurrentTransformer)

    End Function

    Private Function change_Power_PotentialTransformer() As Boolean

        ' Id 97 is the PotentialTransformer id on the save path as well.
        Return ChangeEventNumData(97, ATD.power.PotentialTransformer)

    End Function

    Private Function change_Power_PhaseConfiguration() As Boolean

        ' Id 98 is the PhaseConfiguration id on the save path as well.
        Return ChangeEventNumData(98, ATD.power.PhaseConfiguration)

    End Function

    Private Function change_Power_PhaseAngle() As Boolean

        Return ChangeEventNumData(99, ATD.power.PhaseAngle)

    End Function

    Private Function change_Power_MissingCurrents() As Boolean

        ' Id 100 is the MissingCurrents id, the setting the save path also echoes through
        ' Debug.WriteLine.
        Return ChangeEventNumData(100, ATD.power.MissingCurrents)

    End Function

    Private Function change_Power_PhaseRotationSeq() As Boolean

        ' Id 101 is the PhaseRotationSeq id on the save path as well.
        Return ChangeEventNumData(101, ATD.power.PhaseRotationSeq)

    End Function

    ''' <summary>
    ''' The settings above go to the event num data table. Percent full-load HP, speed, torque
    ''' and the calculated results go to q_belmemex_test_scalar_data, which is the counterpart of
    ''' mevent_num_data on the save path. Here the value is written with 0, 0, without the flag
    ''' for zero or negative values.
    ''' </summary>
    Private Function change_Power_PercentFullLoadHP() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 108, ATD.power.PercentFullLoadHP, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Writes percent FLA under id 2 with 0, 0. change_Power_ResultsArrayData writes the same id
    ''' with the zero-or-negative flag.
    ''' </summary>
    Private Function change_Power_PercentFullLoadAMP() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 2, ATD.power.PercentFullLoadAmp, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Id 109, read from ATD.power.EstimatedSpeed, the same source FillPowerScalarData uses.
    ''' </summary>
    Private Function change_Power_EstimatedSpeed() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 109, ATD.power.EstimatedSpeed, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Torque is read from ATD.com.vType, not ATD.power, which matches the save path for id 110.
    ''' </summary>
    Private Function change_Power_EstimatedTorque() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False
            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 110, ATD.com.vType.EstimatedTorqueOutput_107, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Rewrites the calculated results into q_belmemex_test_scalar_data with the same ids as
    ''' FillPowerScalarData. Efficiency and output HP are written with 0, 0, and only percent
    ''' FLA is flagged. Percent full-load HP, speed and torque are written by their own change
    ''' functions.
    ''' </summary>
    Private Function change_Power_ResultsArrayData() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' ret stays 0 until the percent FLA test near the end, and intDefThresh is passed only
            ' with that one write.
            Dim ret As Int16 = 0
            Dim intDefThresh As Int16 = 2

            '========================================================================================================================
            'set the value for voltage LtL, LtL crest, THD, Reactance and Impedence.
            'Channel 1
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 87, ATD.com.vType.VoltLtLFundRMS1_0, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 156, ATD.com.vType.VoltLtLFundRMS2_4, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 155, ATD.com.vType.VoltLtLFundRMS3_8, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 9, ATD.com.vType.VoltLtLFundRMSavg_12, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 82, ATD.com.vType.VoltLtLFundRMSImbal_13, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 44, ATD.com.vType.VoltUnbalDeratFact_15, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 85, ATD.com.vType.VoltLtLCrest1_2, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 154, ATD.com.vType.VoltLtLCrest2_6, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 153, ATD.com.vType.VoltLtLCrest3_10, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 86, ATD.com.vType.VoltLtLTHD1_3, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 158, ATD.com.vType.VoltLtLTHD2_7, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 157, ATD.com.vType.VoltLtLTHD3_11, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 33, ATD.com.vType.HarmonicVoltageFactor_14, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 43, ATD.com.vType.HarmonicDeratingFactor_16, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 79, ATD.com.vType.VoltLtNFundRMS1_17, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 149, ATD.com.vType.VoltLtNFundRMS2_21, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 150, ATD.com.vType.VoltLtNFundRMS3_25, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 8, ATD.com.vType.VoltLtNFundRMSavg_29, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 81, ATD.com.vType.VoltLtNFundRMSImbal_30, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 78, ATD.com.vType.VoltLtNCrest1_19, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 147, ATD.com.vType.VoltLtNCrest2_23, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 148, ATD.com.vType.VoltLtNCrest3_27, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 80, ATD.com.vType.VoltLtNTHD1_20, 0, 0)
            ' As on the save path, ids 80 and 205 get the same phase-1 value.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 205, ATD.com.vType.VoltLtNTHD1_20, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 151, ATD.com.vType.VoltLtNTHD2_24, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 152, ATD.com.vType.VoltLtNTHD3_28, 0, 0)

            'Channel 2
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 16, ATD.com.vType.CurrentFundRMS1_31, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 121, ATD.com.vType.CurrentFundRMS2_35, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 122, ATD.com.vType.CurrentFundRMS3_39, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 6, ATD.com.vType.CurrentFundRMSavg_43, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 19, ATD.com.vType.CurrentFundRMSImbal_47, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 18, ATD.com.vType.CurrentCrest1_33, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 125, ATD.com.vType.CurrentCrest2_37, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 126, ATD.com.vType.CurrentCrest3_41, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 17, ATD.com.vType.CurrentTHD1_34, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 200, ATD.com.vType.CurrentTHD2_38, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 201, ATD.com.vType.CurrentTHD1_34, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 123, ATD.com.vType.CurrentTHD2_38, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 124, ATD.com.vType.CurrentTHD3_42, 0, 0)

            '========================================================================================================================
            'set the value for voltage power, VA, VAR and PF.
            'Channel 1
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 53, ATD.com.vType.KW_Phase1_57, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 141, ATD.com.vType.KW_Phase2_61, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 142, ATD.com.vType.KW_Phase3_65, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 69, ATD.com.vType.KW_PhaseTotal_69, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 52, ATD.com.vType.KVAR_Phase1_58, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 139, ATD.com.vType.KVAR_Phase2_62, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 140, ATD.com.vType.KVAR_Phase3_66, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 68, ATD.com.vType.KVAR_PhaseTotal_70, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 51, ATD.com.vType.KVA_Phase1_59, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 137, ATD.com.vType.KVA_Phase2_63, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 138, ATD.com.vType.KVA_Phase3_67, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 67, ATD.com.vType.KVA_PhaseTotal_71, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 54, ATD.com.vType.PF_Phase1_60, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 143, ATD.com.vType.PF_Phase2_64, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 144, ATD.com.vType.PF_Phase3_68, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 70, ATD.com.vType.PF_PhaseAverage_72, 0, 0)

            '========================================================================================================================
            'set the value for efficiency, horsepower and speed.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 27, ATD.com.vType.ApproxEfficiency_77, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 47, ATD.com.vType.OutputHP_78, 0, 0)

            '========================================================================================================================
            'set the value for impedance and reactance.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 59, ATD.com.vType.ImpedenceImbalance_101, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 60, ATD.com.vType.ImpSelMag_Pos_93, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 62, ATD.com.vType.ImpSelMag_Neg_97, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 61, ATD.com.vType.ImpSelMag_Zero_89, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 41, ATD.com.vType.ImpMutMag_Pos_95, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 40, ATD.com.vType.ImpMutMag_Neg_99, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 42, ATD.com.vType.ImpMutMag_Zero_91, 0, 0)

            '========================================================================================================================
            'set the value for sequence voltages and currents.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 76, ATD.com.vType.VoltLtLPos_48, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 75, ATD.com.vType.VoltLtLNeg_49, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 77, ATD.com.vType.VoltLtLZero_50, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 73, ATD.com.vType.VoltLtNPos_51, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 72, ATD.com.vType.VoltLtNNeg_52, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 74, ATD.com.vType.VoltLtNZero_53, 0, 0)

            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 21, ATD.com.vType.CurrentPos_54, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 20, ATD.com.vType.CurrentNeg_55, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 22, ATD.com.vType.CurrentZero_56, 0, 0)

            '========================================================================================================================
            'set the value for percent FLA.
            If ATD.power.PercentFullLoadAmp <= 0.0 Then ret = 1
            ' Example: PercentFullLoadAmp = -1 sets ret to 1 just before this call, so the call
            ' passes 1 and 2. ret is not used again in this method.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 2, ATD.power.PercentFullLoadAmp, ret, intDefThresh)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 111, ATD.com.vType.currentzero, 0, 0)

            '========================================================================================================================
            'set the value for reference type.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 168, ATD.com.vType.VoltLtLTotRMS1_1, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 169, ATD.com.vType.CurrentTotRMS1_32, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 170, ATD.com.vType.CurrentTotRMS2_36, 0, 0)
            ' As in FillPowerScalarData, id 171 is read from ATD.power, while the three before it
            ' come from vType.
            DatasetValueSetter.SetDataValue(test_data_dataset, "q_belmemex_test_scalar_data", 171, ATD.power.DifferentialCurrent, 0, 0)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the six channel arrays from RawData, with the same frame layout and length rule
    ''' as Save. It writes them into q_belmemex_test_raw_data under the ids used by
    ''' FillPowerDynamicData. Only the arrays are written: the fixed x fields and Save's base64
    ''' conversion are not applied here.
    ''' </summary>
    Private Function change_Power_RawData() As Boolean
        Try

            If ATD.com.m_IsTestSaved = False Then Return False

            Dim test_data_dataset As Object = ATD.com.m_TestDataDataSet
            ' RawData is read fresh, so samples replaced in ATD after the save are the ones
            ' written here.
            Dim arr() As Int32 = ATD.power.RawData

            'size the temporary float arrays used to set the dataset.
            Dim tempsize As Int32 = (UBound(arr) + 1) / 6 - 1
            ' Same sizing rule as Save: a RawData of 6 × n values yields n samples per channel,
            ' and an empty RawData yields empty arrays.
            Dim temp_raw_v1(tempsize) As Single, temp_raw_i1(tempsize) As Single
            Dim temp_raw_v2(tempsize) As Single, temp_raw_i2(tempsize) As Single
            Dim temp_raw_v3(tempsize) As Single, temp_raw_i3(tempsize) As Single


            'fill the temporary float arrays from between the int32 array.
            For i As Int32 = 0 To tempsize
                temp_raw_v1(i) = arr(i * 6 + 0)
                temp_raw_i1(i) = arr(i * 6 + 1)
                temp_raw_v2(i) = arr(i * 6 + 2)
                temp_raw_i2(i) = arr(i * 6 + 3)
                temp_raw_v3(i) = arr(i * 6 + 4)
                temp_raw_i3(i) = arr(i * 6 + 5)
            Next

            ' test_data_dataset is declared as Object, so the SetRawData overload is chosen at run
            ' time from the dataset's actual type. The ids match FillPowerDynamicData channel for
            ' channel.
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 84, temp_raw_v1, False)
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 159, temp_raw_v2, False)
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 160, temp_raw_v3, False)
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 23, temp_raw_i1, False)
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 127, temp_raw_i2, False)
            DatasetValueSetter.SetRawData(test_data_dataset, "q_belmemex_test_raw_data", 128, temp_raw_i3, False)

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

End Class
