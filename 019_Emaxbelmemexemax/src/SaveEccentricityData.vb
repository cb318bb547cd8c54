''' <summary>
''' Handles saving eccentricity data
''' </summary>
Partial Public Class SaveEccentricityData
    Implements ISaveData

    ''' <summary>
    ''' The state every method here reads. Measurements and settings come from ATD.eccen, and asset
    ''' keys, templates and the saved-test dataset come from ATD.com. No method checks it for
    ''' Nothing, so a null ATD surfaces as an exception that is caught and turned into False.
    ''' </summary>
    Public Property ATD As ZenroLin.belmemex.emax.ActiveTestData

    ''' <summary>
    ''' ByRef has no effect here because the parameter is never reassigned. Only the reference is
    ''' stored, so later changes to the caller's ActiveTestData are seen by this object.
    ''' </summary>
    Public Sub New(ByRef atd As ZenroLin.belmemex.emax.ActiveTestData)
        Me.ATD = atd
    End Sub

    ''' <summary>
    ''' Fills the shared test template and stores it through createTest. It then reloads
    ''' ATD.com.m_TestDataDataSet, which is the dataset every change_Eccen_ function edits
    ''' afterwards. save_test False skips createTest but still fills and reloads. fill_dataset_only
    ''' True also writes the filled template back into ATD.com. pdo_obj, if given, replaces
    ''' ATD.GetPDORef. Any exception is reported and turns the result into False.
    ''' </summary>
    Public Function Save(Optional ByVal fill_dataset_only As Boolean = False, Optional ByVal pdo_obj As Object = Nothing, Optional ByVal save_test As Boolean = True) As Boolean Implements ISaveData.Save
        Dim data() As Integer, gmt_test_date_time As String, asset_uuid As String, asset_org_site As String
        Dim asset_section_id As Integer, test_type_id As Integer, x() As Single, y() As Single
        Dim z() As Single, num_data_sets As Integer, i As Integer, dataset_template As Data.DataSet
        Dim pdo As Object
        Dim snapshot_list_ds As Data.DataSet, data_sel As EmaxCalculations
        Dim event_count As Integer

        Try
            data = ATD.eccen.rawData
            asset_org_site = ATD.com.m_AssetOrgSite
            asset_uuid = ATD.com.m_AssetUUID
            gmt_test_date_time = ATD.com.m_GMTTestDateTime
            asset_section_id = ATD.com.m_BelmemexAssetSectionId
            test_type_id = ATD.com.m_TestTypeId

            'Setup dynamic data and delineate phase data
            num_data_sets = CInt((UBound(data) + 1) / 3 - 1)
            ' The flat sample array holds interleaved triples: index 3i is phase 1, 3i+1 is phase
            ' 2 and 3i+2 is phase 3. With 6144 values, (6143+1)/3-1 = 2047, so each array gets
            ' 2048 slots. An empty array gives -1, so the arrays are empty and the loop never
            ' runs. With 8 values, CInt(1.67) = 2, the loop reads index 8 and throws, and Save
            ' returns False.
            ReDim x(num_data_sets), y(num_data_sets), z(num_data_sets)
            For i = 0 To num_data_sets
                x(i) = data(i * 3 + 0)
                y(i) = data(i * 3 + 1)
                z(i) = data(i * 3 + 2)
            Next 'for each data set
            ' The template held in ATD.com is filled in place. The fill helpers below only set
            ' values in it and never add or remove rows.
            dataset_template = ATD.com.m_TestDataTemplate 'get test template
            ' pdo is late bound as Object, so the calls made on it below are resolved at run time.
            If pdo_obj Is Nothing Then
                pdo = ATD.GetPDORef
            Else
                pdo = pdo_obj
            End If

            'setup the file to report on
            snapshot_list_ds = pdo.getTestEventsByAssetList(asset_org_site, asset_uuid, , , asset_section_id, test_type_id, , , True, event_count)

            ' The common event fields are filled first. The eccentricity-specific fills further
            ' down then write into the same template.
            TestDataFiller.FillGMTEvent(dataset_template, ATD.com)
            TestDataFiller.FillTestEventData(dataset_template, ATD.com)
            ' The hardware lookup is guarded on its own. If the UI reference or its selection
            ' throws, hw stays Nothing and saving continues without it.
            Dim hw As Object = Nothing
            Try
                If ATD.GetUIRef().activeselection.hardware IsNot Nothing Then
                    hw = ATD.GetUIRef().activeselection.hardware
                End If
            Catch ex As Exception
                hw = Nothing
            End Try
            ' FillTestEventData runs again here, this time with the hardware object that was found
            ' or with Nothing.
            TestDataFiller.FillTestEventData(dataset_template, ATD.com, hw)
            FillEccenTestEventNumData(dataset_template, gmt_test_date_time, asset_uuid, asset_org_site)
            ' x, y and z are Single arrays, so this call binds to the Single overload of
            ' FillEccenDynamicData.
            FillEccenDynamicData(dataset_template, x, y, z)
            FillEccenScalarData(dataset_template)

            'convert data
            data_sel = New EmaxCalculations
            ' The conversion runs on the fully filled template, before rows are accepted and
            ' before createTest receives it.
            data_sel.ConvertRawBinaryToBase64(dataset_template)
            ' AcceptChanges marks every row in q_belmemex_spa_peak as Unchanged. From then on,
            ' their row state no longer reports them as added or modified.
            dataset_template.Tables("q_belmemex_spa_peak").AcceptChanges()
            'save test
            If save_test Then
                pdo.createTest(dataset_template, , , False)
            End If

            If fill_dataset_only Then
                ' _ATD is the backing field of the auto-property ATD, so this is the same object
                ' that ATD returns.
                _ATD.com.m_TestDataTemplate = dataset_template
            End If
            ' The test is read back with the same asset, section and test type. The GMT time is
            ' passed as both bounds. This reload runs whether or not createTest was called.
            ATD.com.m_TestDataDataSet = pdo.getBelmeMexTestDataDataSet(ATD.com.m_AssetOrgSite, ATD.com.m_AssetUUID, ATD.com.m_BelmemexAssetSectionId, ATD.com.m_TestTypeId, ATD.com.m_GMTTestDateTime, ATD.com.m_GMTTestDateTime, False)
            Save = True 'return success
        Catch ex As Exception
            Debug.DisplayError(ex)
            Save = False
        End Try
    End Function

    ''' <summary>
    ''' Sets the acquisition settings in belmemex_test_event_num_data under numeric codes: 58, 45,
    ''' 10, 93, 94, 162, 163, 103, 104 and 91. A saved test is later edited through
    ''' q_belmemex_test_event_num_data under these same codes.
    ''' </summary>
    Private Sub FillEccenTestEventNumData(ByRef TestDataTemplate As Data.DataSet, ByVal gmt_test_date_time As String, ByVal asset_uuid As String, ByVal asset_org_site As String)
        'WARNING: TEST DATA TEMPLATE IS STATIC OBJECT. ONLY FILL IT, DON'T CHANGE THE NUMBER OF COLUMS O RROWS IT HAS!

        Try
            'belmemex_test_event_num_data
            Dim tablename As String = "belmemex_test_event_num_data"

            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 58, ATD.eccen.SampFreq) 'SAMPLING FREQUENCY
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 45, ATD.eccen.SampNum) 'SAMPLES
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 10, ATD.eccen.CarrierFreq) 'CARRIER FREQUENCY
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 93, ATD.eccen.CurrentTransformer) 'CURRENT OUTPUT
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 94, ATD.eccen.CurrentScaleFactorA) 'CURRENT SCALE FACTORS
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 162, ATD.eccen.CurrentScaleFactorB) 'CURRENT SCALE FACTORS
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 163, ATD.eccen.CurrentScaleFactorC) 'CURRENT SCALE FACTORS
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 103, ATD.eccen.WindowsFunction) 'WINDOW FUNCTION
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 104, ATD.eccen.NoiseLevel) 'NOISE LEVEL
            DatasetValueSetter.SetDataValue(TestDataTemplate, tablename, 91, ATD.eccen.ProbeSetting) 'PROBE SETTING
            'fill mandatory fields
            For Each r As Data.DataRow In TestDataTemplate.Tables(tablename).Rows
                r("gmt_event") = gmt_test_date_time
                r("asset_UUID") = asset_uuid
                r("asset_org_site") = asset_org_site
            Next
        Catch ex As Exception
            ' The exception is rethrown, so it reaches the Catch in Save and makes Save return
            ' False.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three phase traces into belmemex_sp_raw_data under codes 23, 127 and 128.
    ''' change_Eccen_RawData uses the same codes for a saved test. The fixed per-row fields are then
    ''' set.
    ''' </summary>
    Private Sub FillEccenDynamicData(ByRef test_data_template_dataset As Data.DataSet, ByRef phase_1() As Single, ByRef phase_2() As Single, ByRef phase_3() As Single)
        Try
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, phase_1) 'phase 1
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, phase_2) 'phase 2
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, phase_3) 'phase 3
            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Integer overload with the same table, codes and follow-up as the Single one. Overload
    ''' resolution picks it only when Integer arrays are passed.
    ''' </summary>
    Private Sub FillEccenDynamicData(ByRef test_data_template_dataset As Data.DataSet, ByRef phase_1() As Integer, ByRef phase_2() As Integer, ByRef phase_3() As Integer)
        Try
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, phase_1) 'phase 1
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, phase_2) 'phase 2
            DatasetValueSetter.SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, phase_3) 'phase 3
            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each row of belmemex_sp_raw_data gets the same constant values. None of them are derived
    ''' from rawData. If the table is absent, nothing happens and no error is raised.
    ''' </summary>
    Private Sub fillSPRawDataXFields(ByRef template_dataset As Data.DataSet)
        If template_dataset.Tables.Contains("belmemex_sp_raw_data") Then
            For Each row As Data.DataRow In template_dataset.Tables("belmemex_sp_raw_data").Rows
                row.Item("x_eu_db_site") = "0000000000000000"
                row.Item("x_eu_db_id") = 0
                row.Item("x_eu_type_code") = 30
                row.Item("off_units") = 0
                row.Item("max_units") = 0.166666239500046
                row.Item("number_of_samples") = 2048
            Next
        End If
    End Sub


    'UPDATE DATA FUNCTIONS
    Public Function Update_Eccen_SpeedChanged() As Boolean
        ' Each change_ function catches its own errors and returns False. Every step still
        ' runs, and this returns False when the test is not saved or any step fails.
        Try
            ' Each call sits on the left of And, and And does not short-circuit, so every step
            ' runs even after an earlier one has returned False.
            Dim ok As Boolean = change_Eccen_Speed()
            ok = change_Eccen_EccenFreq() And ok
            ok = change_Eccen_Peaks() And ok

            Return ok
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The returned flags are not combined. Each called function catches its own errors, so this
    ''' returns True unless an exception escapes one of them. change_Eccen_Bars runs first, and the
    ''' asset edit does not depend on the test being saved.
    ''' </summary>
    Public Function Update_Eccen_BarsChanged() As Boolean
        Try
            change_Eccen_Bars()
            change_Eccen_EccenFreq()
            change_Eccen_Peaks()
            change_Eccen_Speed()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refreshes the sampling settings first, then the window function, then the results that
    ''' depend on them. The False results are collected the same way as in
    ''' Update_Eccen_SpeedChanged.
    ''' </summary>
    Public Function Update_Eccen_WinFunctions() As Boolean
        Try
            Dim ok As Boolean = change_Eccen_SampNum()
            ok = change_Eccen_SampFreq() And ok
            ok = change_Eccen_WinFunctions() And ok
            ok = change_Eccen_EccenFreq() And ok
            ok = change_Eccen_MaxAmpFreq() And ok
            ok = change_Eccen_CurrentTotRMS() And ok
            ok = change_Eccen_Peaks() And ok
            ok = change_Eccen_Speed() And ok
            Return ok
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes only the eccentricity frequency, peaks and speed. It returns False if the test is not
    ''' saved or if any write fails.
    ''' </summary>
    Public Function Update_Eccen_Eccentricity() As Boolean
        Try
            Dim ok As Boolean = change_Eccen_EccenFreq()
            ok = change_Eccen_Peaks() And ok
            ok = change_Eccen_Speed() And ok
            Return ok
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The widest refresh. It covers settings, spectral results, raw traces and percent FLA. Noise
    ''' level and speed are not included here.
    ''' </summary>
    Public Function Update_Eccen_CorrectedDisplay() As Boolean
        Try
            Dim ok As Boolean = change_Eccen_SampNum()
            ok = change_Eccen_SampFreq() And ok
            ok = change_Eccen_CurrentTransformer() And ok
            ok = change_Eccen_ProbeSettings() And ok
            ok = change_Eccen_CurrentScaleFactors() And ok
            ok = change_Eccen_WinFunctions() And ok
            ok = change_Eccen_EccenFreq() And ok
            ok = change_Eccen_MaxAmpFreq() And ok
            ok = change_Eccen_CurrentTotRMS() And ok
            ok = change_Eccen_Peaks() And ok
            ok = change_Eccen_RawData() And ok
            ok = change_Eccen_PercentFLA() And ok
            Return ok
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the test is not saved, control falls out of the If and the function returns its default
    ''' value, False. The same applies to change_Eccen_SampNum and change_Eccen_SampFreq.
    ''' </summary>
    Private Function change_Eccen_PercentFLA() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 2, ATD.eccen.PctFLA)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Code 45, the same code FillEccenTestEventNumData uses for the sample count.
    ''' </summary>
    Private Function change_Eccen_SampNum() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 45, ATD.eccen.SampNum)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Code 58, matching the template fill in FillEccenTestEventNumData.
    ''' </summary>
    Private Function change_Eccen_SampFreq() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 58, ATD.eccen.SampFreq)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Edits the asset record rather than the test, so it runs whether or not the test is saved. It
    ''' loads the asset dataset and takes only the first as_num_data row whose an_type_code is '34'.
    ''' It writes NPBars into both that row's display and data values, saves the asset for the
    ''' active site, and then refreshes ATD.com.m_AssetSummary.
    ''' </summary>
    Private Function change_Eccen_Bars() As Boolean
        Try
            Dim pdo As Object = ATD.GetPDORef, ui As Object = ATD.GetUIRef, asset_ds As Data.DataSet, asset_rows As Data.DataRow()
            asset_ds = pdo.getAssetDataSet(ATD.com.m_AssetUUID, ATD.com.m_as_db_site, ATD.com.m_as_db_id, ATD.com.m_as_type_code)
            asset_rows = asset_ds.Tables("as_num_data").Select("an_type_code='34'")
            If asset_rows.Length > 0 Then
                asset_rows(0).Item("display_value") = ATD.eccen.Spec.NPBars
                asset_rows(0).Item("data_value") = ATD.eccen.Spec.NPBars
            Else
                ' With no matching row, the exception goes to the Catch below. There the user is
                ' told, and False is returned without calling editAsset.
                Err.Description = "No bars found Asset DataSet"
                Throw New Exception(Err.Description)
            End If
            pdo.editAsset(asset_ds, ui.activeSelection.site.site_code)
            ATD.com.m_AssetSummary = pdo.getBelmeMexAssetSummaryList(ATD.com.m_AssetOrgSite, ATD.com.m_AssetUUID)
            Return True
        Catch ex As Exception
            InformUser.ProgramError("Updating Bars Failed!", "Updating bars")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This function and the similar ones below it return False explicitly when the test is not
    ''' saved. Each one writes into the reloaded m_TestDataDataSet under the code that the template
    ''' fill used.
    ''' </summary>
    Private Function change_Eccen_WinFunctions() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 103, ATD.eccen.WindowsFunction)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Code 91, as in FillEccenTestEventNumData.
    ''' </summary>
    Private Function change_Eccen_ProbeSettings() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 91, ATD.eccen.ProbeSetting)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The three per-phase scale factors use codes 94, 162 and 163. The writes happen one after
    ''' another, so a failure on a later one leaves the earlier ones already written.
    ''' </summary>
    Private Function change_Eccen_CurrentScaleFactors() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 94, ATD.eccen.CurrentScaleFactorA)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 162, ATD.eccen.CurrentScaleFactorB)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 163, ATD.eccen.CurrentScaleFactorC)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Code 93, as in the template fill.
    ''' </summary>
    Private Function change_Eccen_CurrentTransformer() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 93, ATD.eccen.CurrentTransformer)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Code 104, as in the template fill. None of the Update_ functions call this one.
    ''' </summary>
    Private Function change_Eccen_NoiseLevel() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_event_num_data", 104, ATD.eccen.NoiseLevel)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Four peak amplitudes are written under codes 48, 133, 134 and 166, then their frequencies
    ''' under 49, 135, 136 and 167. These are the codes FillEccenScalarData uses.
    ''' </summary>
    Private Function change_Eccen_Peaks() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 48, ATD.eccen.Peak1_NegThirdAmp)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 133, ATD.eccen.Peak2_NegFirstAmp)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 134, ATD.eccen.Peak3_PosFirstAmp)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 166, ATD.eccen.Peak4_PosThirdAmp)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 49, ATD.eccen.Peak1_NegThirdFreq)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 135, ATD.eccen.Peak2_NegFirstFreq)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 136, ATD.eccen.Peak3_PosFirstFreq)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 167, ATD.eccen.Peak4_PosThirdFreq)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_Eccen_EccenFreq() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                ' The two branches write the same value under code 26. They differ only in the
                ' trailing arguments passed to SetDataValue: 0 when the speed status is
                ' LCStatus.Other, and 1, 2 otherwise.
                If ATD.eccen.Speed_lc_status = LCStatus.Other Then
                    DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 26, ATD.eccen.EccenFreq, 0)
                Else
                    DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 26, ATD.eccen.EccenFreq, 1, 2)
                End If
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The three per-phase frequencies use codes 36, 131 and 132.
    ''' </summary>
    Private Function change_Eccen_MaxAmpFreq() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 36, ATD.eccen.MaxAmpFreq1)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 131, ATD.eccen.MaxAmpFreq2)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 132, ATD.eccen.MaxAmpFreq3)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Per-phase RMS values go under 57, 145 and 146, and the imbalance goes under code 1.
    ''' </summary>
    Private Function change_Eccen_CurrentTotRMS() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 57, ATD.eccen.CurrentTotRMS1)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 145, ATD.eccen.CurrentTotRMS2)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 146, ATD.eccen.CurrentTotRMS3)
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 1, ATD.eccen.CurrentTotRMSImbal)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the three traces from the current ATD.eccen.rawData. Whatever rawData holds now
    ''' replaces the stored traces of the saved test.
    ''' </summary>
    Private Function change_Eccen_RawData() As Boolean
        Try
            If (ATD.com.m_IsTestSaved) Then
                Dim test_ds As Object = ATD.com.m_TestDataDataSet
                'get data
                Dim data() As Integer = ATD.eccen.rawData
                ' This splits the samples the same way as Save, with the same rounding and
                ' bounds. The traces go to q_belmemex_test_raw_data, and the fixed x-axis
                ' fields are not written again here.
                Dim num_data_sets As Integer = CInt((UBound(data) + 1) / 3 - 1), i As Integer
                Dim x(num_data_sets) As Single, y(num_data_sets) As Single, z(num_data_sets) As Single
                For i = 0 To num_data_sets
                    x(i) = data(i * 3 + 0)
                    y(i) = data(i * 3 + 1)
                    z(i) = data(i * 3 + 2)
                Next 'for each data set

                ' Codes 23, 127 and 128 hold phases 1, 2 and 3, the same as FillEccenDynamicData.
                DatasetValueSetter.SetRawData(test_ds, "q_belmemex_test_raw_data", 23, x)
                DatasetValueSetter.SetRawData(test_ds, "q_belmemex_test_raw_data", 127, y)
                DatasetValueSetter.SetRawData(test_ds, "q_belmemex_test_raw_data", 128, z)
            Else : Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The eccentricity results in the template's scalar table (mevent_num_data), under the codes the
    ''' change_Eccen_ functions edit them by in a saved test; the speed (64) as FillDemodScalarData
    ''' writes it; the class and tech type ids on every row.
    ''' </summary>
    Private Sub FillEccenScalarData(ByRef test_data_template_dataset As DataSet)
        Const table As String = "mevent_num_data"
        ' The trailing arguments depend on whether Speed_lc_status is 0: it gets 0, 0 when it is
        ' 0, and 1, 4 otherwise. change_Eccen_Speed chooses between them the same way for a saved
        ' test.
        If ATD.eccen.Speed_lc_status = 0 Then
            DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 64, ATD.eccen.Speed, 0, 0)
        Else
            DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 64, ATD.eccen.Speed, 1, 4)
        End If
        ' Each remaining code matches the one a change_Eccen_ function later uses in
        ' q_belmemex_test_scalar_data. That keeps fill-time and edit-time values in the same
        ' slots.
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 2, ATD.eccen.PctFLA)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 26, ATD.eccen.EccenFreq)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 36, ATD.eccen.MaxAmpFreq1)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 131, ATD.eccen.MaxAmpFreq2)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 132, ATD.eccen.MaxAmpFreq3)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 57, ATD.eccen.CurrentTotRMS1)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 145, ATD.eccen.CurrentTotRMS2)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 146, ATD.eccen.CurrentTotRMS3)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 1, ATD.eccen.CurrentTotRMSImbal)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 48, ATD.eccen.Peak1_NegThirdAmp)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 133, ATD.eccen.Peak2_NegFirstAmp)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 134, ATD.eccen.Peak3_PosFirstAmp)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 166, ATD.eccen.Peak4_PosThirdAmp)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 49, ATD.eccen.Peak1_NegThirdFreq)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 135, ATD.eccen.Peak2_NegFirstFreq)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 136, ATD.eccen.Peak3_PosFirstFreq)
        DatasetValueSetter.SetDataValue(test_data_template_dataset, table, 167, ATD.eccen.Peak4_PosThirdFreq)
        ' This loop runs after all the value writes, so every row of the table carries the class
        ' and tech type ids.
        For Each row As DataRow In test_data_template_dataset.Tables(table).Rows
            row("lc_belmemex_class_type_id") = 2
            ' With no UI reference, the fixed id 9 is used. Otherwise the id comes from
            ' EmaxTechType for that UI reference.
            row("lc_belmemex_tech_type_id") = If(ATD.GetUIRef Is Nothing, 9, EmaxTechType.GetTechTypeId(ATD.GetUIRef))
        Next
    End Sub

    ''' <summary>The speed of a saved eccentricity test (code 64 of its scalar data), with its status as FillEccenScalarData writes it.</summary>
    Private Function change_Eccen_Speed() As Boolean
        Try
            ' Exits before touching the dataset when the test has not been saved. In that case
            ' m_TestDataDataSet may not reflect this test.
            If Not ATD.com.m_IsTestSaved Then Return False
            Dim test_ds As Object = ATD.com.m_TestDataDataSet
            If ATD.eccen.Speed_lc_status = 0 Then
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 64, ATD.eccen.Speed, 0, 0)
            Else
                DatasetValueSetter.SetDataValue(test_ds, "q_belmemex_test_scalar_data", 64, ATD.eccen.Speed, 1, 4)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

