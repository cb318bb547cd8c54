' Builds and saves a demod test from the ActiveTestData held in ATD, then keeps the saved copy in
' step with later edits. Save fills the test data template in a fixed order: GMT event, test event
' data, event numeric values, raw spectra and scalar values. It then converts raw binary to
' Base64, removes null ordering_seq entries, adds band-alarm peaks, creates the test through the
' PDO object and reloads the stored dataset into m_TestDataDataSet. The Update_ functions then
' write changed demod values into that reloaded set through the change_ helpers, and each helper
' writes nothing until m_IsTestSaved is set.
Imports pdmaemaxinterface
Imports ZenroLin.belmemex
Public Class SaveDemodData
    Implements ISaveData

    ''' <summary>
    ''' Save and every change_ helper read their values from this object's com and demod members at
    ''' the moment they run.
    ''' </summary>
    Public Property ATD As ZenroLin.belmemex.emax.ActiveTestData

    Sub New(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData)
        ATD = incoming_atd
    End Sub
    ''' <summary>
    ''' Returns True once the test dataset has been reloaded. If anything in the chain throws, the
    ''' handler below catches it and the function returns its default value of False. With save_test
    ''' False no test is created, but the dataset is still re-read from the PDO object.
    ''' </summary>
    Public Function Save(Optional ByVal fill_dataset_only As Boolean = False, Optional ByVal pdo_ref As Object = Nothing, Optional ByVal save_test As Boolean = True) As Boolean Implements ISaveData.Save
        Try
            ' The template is filled in place, so the set passed to createTest is the same object
            ' as ATD.com.m_TestDataTemplate.
            Dim DemodDs As System.Data.DataSet = ATD.com.m_TestDataTemplate

            Dim pdo As Object
            ' A caller may pass its own PDO object; otherwise the one from ATD is used for both
            ' the create and the reload.
            If pdo_ref Is Nothing Then
                pdo = ATD.GetPDORef()
            Else
                pdo = pdo_ref
            End If

            TestDataFiller.FillGMTEvent(DemodDs, ATD.com)
            Dim notCtoolUI As Object = Nothing
            ' Reading the active hardware selection can throw. The inner handler turns that into
            ' Nothing, so the save goes on and FillTestEventData receives Nothing as its hardware
            ' argument.
            Try
                If ATD.GetUIRef.activeselection.hardware IsNot Nothing Then
                    notCtoolUI = ATD.GetUIRef.activeselection.hardware
                End If
            Catch ex As Exception
                notCtoolUI = Nothing
            End Try

            TestDataFiller.FillTestEventData(DemodDs, ATD.com, notCtoolUI)
            FillDemodTestEventNumData(DemodDs, ATD.com.m_GMTTestDateTime, ATD.com.m_AssetUUID, ATD.com.m_AssetOrgSite)
            FillDemodDynamicData(DemodDs)
            FillDemodScalarData(DemodDs)
            
            Dim fcsm As EmaxCalculations = New EmaxCalculations

            ' Runs after FillDemodDynamicData, so the raw spectrum data written there is in the
            ' set when the conversion happens.
            fcsm.ConvertRawBinaryToBase64(DemodDs)

            FormControlSharedMethods.removeNullOrderingSeqEntriesfromTables(DemodDs, Nothing)

            ' Runs after the null ordering_seq cleanup, so the peak rows added here are not
            ' touched by it.
            Me.fillPeaksWithMissingBandAlarms(DemodDs)

            If save_test Then
                pdo.createTest(DemodDs, , , False)
            End If
            ' The GMT test time is passed as both range bounds for this asset, section and test
            ' type. The change_ helpers later edit this reloaded set, not the template.
            ATD.com.m_TestDataDataSet = pdo.getBelmeMexTestDataDataSet(ATD.com.m_AssetOrgSite, ATD.com.m_AssetUUID, ATD.com.m_BelmemexAssetSectionId, _
                                                                                 ATD.com.m_TestTypeId, ATD.com.m_GMTTestDateTime, ATD.com.m_GMTTestDateTime, False)
            Return True
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Band alarms come from table 0 of ATD.demod.dsBandAlarms and are matched to peaks by
    ''' ordering_seq as text, so an alarm already present as a peak is not added twice. Nothing
    ''' happens when the set has no q_belmemex_spa_peak table.
    ''' </summary>
    Private Sub fillPeaksWithMissingBandAlarms(ByRef test_dataset As DataSet)
        'The q_pbm_monitor_web_ctrlpoint PB filters out the non-alarmed peaks and we need them for the demod firmware export
        If test_dataset.Tables.Contains("q_belmemex_spa_peak") Then
            Dim demodAlarmsDs As DataSet = ATD.demod.dsBandAlarms
            Try
                For Each bandAlarmRow As DataRow In demodAlarmsDs.Tables(0).Rows
                    Dim dataRowArray As DataRow() = test_dataset.Tables("q_belmemex_spa_peak").Select("ordering_seq='" & bandAlarmRow("ordering_seq").ToString & "'")
                    If dataRowArray.Length = 0 Then
                        'add it in
                        Dim new_peak_row As DataRow = test_dataset.Tables("q_belmemex_spa_peak").NewRow()
                        ' Every column is first copied from the first existing peak row, so the
                        ' table needs at least one row. If it is empty, Rows(0) throws and the
                        ' catch below ends the loop with no further rows added. Columns not
                        ' overwritten next keep that row's values.
                        For Each col As DataColumn In test_dataset.Tables("q_belmemex_spa_peak").Columns
                            new_peak_row(col.ColumnName) = test_dataset.Tables("q_belmemex_spa_peak").Rows(0)(col.ColumnName)
                        Next

                        new_peak_row("ordering_seq") = bandAlarmRow("ordering_seq").ToString
                        new_peak_row("peak_freq") = bandAlarmRow("peakfreq").ToString
                        new_peak_row("peak_level") = bandAlarmRow("peaklevel").ToString
                        ' A new GUID stops the copied row from carrying the template row's uuid.
                        new_peak_row("uuid") = System.Guid.NewGuid.ToString
                        test_dataset.Tables("q_belmemex_spa_peak").Rows.Add(new_peak_row)
                    End If
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes demod settings into belmemex_test_event_num_data by numeric code, then stamps the GMT
    ''' event and asset keys on the rows. Any exception is rethrown, so Save's handler ends the
    ''' save.
    ''' </summary>
    Private Sub FillDemodTestEventNumData(ByRef test_data_template_dataset As DataSet, gmt_event As String, asset_uuid As String, asset_org_site As String)
        Try

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 91, ATD.demod.ProbeSetting, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 93, ATD.demod.CurrentTransformer, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 94, ATD.demod.CurrentScaleFactorA, 0, 0)


            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 58, ATD.demod.SampFreq, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 45, ATD.demod.SampNum, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 10, ATD.demod.CarrierFreq, 0, 0)
            ' Code 113 gets the constant string "1" rather than a demod property.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 113, "1", 0, 0)

            DatasetValueSetter.SetDataValue(test_data_template_dataset, "belmemex_test_event_num_data", 173, ATD.demod.NPOperatingSpeed, 0, 0)

            ' Runs after the SetDataValue calls, so it stamps every row in the table at that
            ' point, including rows this method did not write.
            For Each testeventrow As DataRow In test_data_template_dataset.Tables("belmemex_test_event_num_data").Rows

                testeventrow("gmt_event") = gmt_event
                testeventrow("asset_UUID") = asset_uuid
                testeventrow("asset_org_site") = asset_org_site
            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Writes scalar demod values into mevent_num_data. The speed call passes 0, 0 when
    ''' Speed_lc_status is 0 and 1, 4 for any other status, and change_Demod_Speed makes the same
    ''' choice for the saved set.
    ''' </summary>
    Private Sub FillDemodScalarData(ByRef test_data_template_dataset As DataSet)


        Try

            'the ATD demod RPM is setup to go through lowercase anyway so there is no need to check it.  We just convert to uppercase if in lower case.
            If ATD.demod.Speed_lc_status = 0 Then
                DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 64, ATD.demod.Speed, 0, 0)
            Else
                ' this demodCtrl speed always comes from the PBM in RPMs
                DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 64, ATD.demod.Speed, 1, 4) 'RPM_CODE
            End If


            ' Codes 2 and 57 here are the same ones change_Demod_PercentFLA and
            ' change_Demod_CurrentRMS1 rewrite in q_belmemex_test_scalar_data, so the two paths
            ' must keep matching codes.
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 95, ATD.demod.LoadVar, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 161, ATD.demod.MaxLoadVar, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 2, ATD.demod.PctFLA, 0, 0)
            DatasetValueSetter.SetDataValue(test_data_template_dataset, "mevent_num_data", 57, ATD.demod.CurrentRMS_1, 0, 0)

            '//////////////////////////////////////////////////////////////////////
            '//		ADD STATIC FIELDS TO EVENT DATA TABLE
            '//		  lc_demod_class_type_id = 2
            '//////////////////////////////////////////////////////////////////////
            For Each row As DataRow In test_data_template_dataset.Tables("mevent_num_data").Rows
                row("lc_belmemex_class_type_id") = 2

                ' With no UI reference the tech type falls back to 9; otherwise EmaxTechType
                ' derives it from the UI.
                If ATD.GetUIRef Is Nothing Then
                    row("lc_belmemex_tech_type_id") = 9
                Else
                    row("lc_belmemex_tech_type_id") = EmaxTechType.GetTechTypeId(ATD.GetUIRef)
                End If

            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies each non-null spectrum from dsDemodSpectrumData into belmemex_sp_raw_data, keyed by
    ''' its belmemex_mloc_type_id, then sets fixed axis values on every raw data row.
    ''' </summary>
    Private Sub FillDemodDynamicData(ByRef test_data_template_dataset As DataSet)
        Try
            ' The empty filter selects all rows, and the sort makes SetRawData receive spectra in
            ' ascending ref_id order.
            Dim DemodSpectrumDataOrdered = ATD.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("", "ref_id Asc")
            For Each row As DataRow In DemodSpectrumDataOrdered
                ' Rows whose data is DBNull are skipped and never passed to SetRawData.
                If Not row("data") Is DBNull.Value Then
                    DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", CInt(row("belmemex_mloc_type_id")), row("data"), False)
                End If

            Next

            ' These constants go on every raw data row, including any row already in the template,
            ' so each row reports 2048 samples whatever spectrum it holds.
            For Each row As DataRow In test_data_template_dataset.Tables("belmemex_sp_raw_data").Rows
                row("x_eu_db_site") = "0000000000000000"
                row("x_eu_db_id") = 0
                row("x_eu_type_code") = 30
                row("off_units") = 0
                row("max_units") = 0.166666239500046
                row("number_of_samples") = 2048
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Each change_ helper returns False without writing when the test is not saved yet, and those
    ''' results are not checked. Since every helper also catches its own exceptions, this returns
    ''' True in practice.
    ''' </summary>
    Public Function Update_Demod_CorrectedDisplay() As Boolean

        Try

            change_Demod_CurrentTransformer()
            change_Demod_ProbeSettings()
            change_Demod_CurrentVoltageScaleFactors()
            change_Demod_PercentFLA()
            change_Demod_CurrentRMS1()
            change_Demod_NPOperatingSpeed()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' A nameplate change rewrites the FLA percent, RMS current, nameplate operating speed and
    ''' measured speed, with the same True result rule as above.
    ''' </summary>
    Public Function Update_Demod_NamePlateChange() As Boolean
        Try
            change_Demod_PercentFLA()
            change_Demod_CurrentRMS1()
            change_Demod_NPOperatingSpeed()
            change_Demod_Speed()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function Update_Demod_NPSpeedChanged() As Boolean
        Try
            change_Demod_NPOperatingSpeed()
            ' The flag is cleared even when the helper skipped the write because the test was
            ' unsaved.
            ATD.demod.Spec.bNPSpeedChanged = False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function Update_Demod_SpeedChanged() As Boolean
        Try
            change_Demod_Speed()
            ' Clears bPercentFLADetectsNPChange after the speed call, whether or not the write
            ' happened.
            ATD.demod.Spec.bPercentFLADetectsNPChange = False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Each change_ helper writes one demod value into ATD.com.m_TestDataDataSet, the set Save
    ''' reloaded. It returns False before the test is saved or on any error.
    ''' </summary>
    Private Function change_Demod_ProbeSettings() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_event_num_data", 91, ATD.demod.ProbeSetting, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_Demod_CurrentVoltageScaleFactors() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_event_num_data", 94, ATD.demod.CurrentScaleFactorA, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_Demod_CurrentTransformer() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_event_num_data", 93, ATD.demod.CurrentTransformer, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_Demod_PercentFLA() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            ' Values filled into mevent_num_data in the template are corrected here in
            ' q_belmemex_test_scalar_data.
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_scalar_data", 2, ATD.demod.PctFLA, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_Demod_CurrentRMS1() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_scalar_data", 57, ATD.demod.CurrentRMS_1, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function change_Demod_NPOperatingSpeed() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If
            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_event_num_data", 173, ATD.demod.NPOperatingSpeed, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function change_Demod_Speed() As Boolean
        Try
            If Not ATD.com.m_IsTestSaved Then
                Return False
            End If

            Dim testDataSet As Object = ATD.com.m_TestDataDataSet
            ' Uses the same Speed_lc_status split as FillDemodScalarData, so a non-zero status,
            ' for example 1, again passes 1, 4 with the speed.
            If ATD.demod.Speed_lc_status = 0 Then
                DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_scalar_data", 64, ATD.demod.Speed, 0, 0)
            Else
                DatasetValueSetter.SetDataValue(testDataSet, "q_belmemex_test_scalar_data", 64, ATD.demod.Speed, 1, 4)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
