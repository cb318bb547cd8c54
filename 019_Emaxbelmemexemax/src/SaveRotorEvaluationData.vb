' Builds, saves and later corrects a rotor evaluation test record in datasets held by the shared
' ActiveTestData object. Save splits the interleaved three-phase current samples into per-phase
' arrays and fills the shared template dataset with event, numeric, raw and scalar values. It then
' hands the template to the data object's createTest and reloads the saved test into
' m_TestDataDataSet. The Update_RotEval_* functions later push changed rotor values into that
' reloaded dataset, one field id at a time. Most change_ steps write only once m_IsTestSaved is
' set.
Imports ZenroLin.belmemex

Public Class SaveRotorEvaluationData
    Implements ISaveData
    ''' <summary>
    ''' Every method reads and writes the test through this one object, so Save, the fill helpers
    ''' and the change_ steps all share its com and RotEval state.
    ''' </summary>
    Property ATD As ZenroLin.belmemex.emax.ActiveTestData


    ''' <summary>
    ''' ByRef has no effect beyond the call: only the reference is kept, and later changes made
    ''' through ATD are seen by the caller's object too.
    ''' </summary>
    Public Sub New(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        Me.ATD = active_test_data

    End Sub

    ''' <summary>
    ''' Returns True once the template is filled, saved if save_data is set, and the test dataset
    ''' reloaded; any exception from a step, including the fill helpers' rethrows, is shown through
    ''' Debug.DisplayError and gives False.
    ''' </summary>
    Public Function Save(Optional fill_dataset_only As Boolean = False, Optional pdo_obj As Object = Nothing, Optional save_data As Boolean = True) As Boolean Implements ISaveData.Save

        Try

            '' Actual Data ''

            Dim raw_data_array As Int32() = CType(ATD.RotEval.rawData, Int32())

            Dim asset_org_site As String = ATD.com.m_AssetOrgSite
            Dim asset_UUID As String = ATD.com.m_AssetUUID
            Dim gmt_test_date_time As String = ATD.com.m_GMTTestDateTime

            ' rawData holds samples interleaved as phase 1, 2, 3, so this is the last index of
            ' each phase array. For 6144 values: 6144 / 3 - 1 = 2047, giving 2048 samples per
            ' phase. An empty array has UBound -1, which gives -1 here, so the phase arrays are
            ' empty and the loop below never runs.
            Dim sample_size As Integer = CInt((UBound(raw_data_array) + 1) / 3 - 1)
            Dim i As Integer
            Dim ch1_array(sample_size) As Single
            Dim ch2_array(sample_size) As Single
            Dim ch3_array(sample_size) As Single

            ' Sample i sits at 3*i, 3*i+1 and 3*i+2. For i = 2, phases 1 to 3 come from indexes 6,
            ' 7 and 8. Each Int32 is widened to Single on assignment.
            For i = 0 To sample_size
                ch1_array(i) = raw_data_array(i * 3 + 0)
                ch2_array(i) = raw_data_array(i * 3 + 1)
                ch3_array(i) = raw_data_array(i * 3 + 2)
            Next i

            '' Set template to fill and get pdo to save with if possible ''
            Dim template_ds As DataSet = ATD.com.m_TestDataTemplate

            Dim pdo_ref As Object
            ' A caller-supplied data object takes priority; otherwise the one held by ATD is used.
            ' It is late-bound, so createTest and getBelmeMexTestDataDataSet are resolved only at
            ' run time.
            If pdo_obj Is Nothing Then
                pdo_ref = ATD.GetPDORef
            Else
                pdo_ref = pdo_obj
            End If

            '''' Fill in Template ''''
            FillGMTEvent(template_ds, ATD.com) 'belmemexTestDataFiller.vb
            ' The first pass fills event data with no hardware. The second pass below repeats it
            ' with whatever hardware the UI selection holds.
            FillTestEventData(template_ds, ATD.com, Nothing) 'belmemexTestDataFiller.vb
            Dim hardware As Object = Nothing
            ' Reading the UI selection may throw, for example when there is no UI reference. Any
            ' failure is swallowed, leaving hardware as Nothing, so the save goes on without it.
            Try
                If ATD.GetUIRef.activeselection.hardware IsNot Nothing Then
                    hardware = ATD.GetUIRef.activeselection.hardware
                End If
            Catch ex As Exception
                hardware = Nothing
            End Try
            FillTestEventData(template_ds, ATD.com, hardware) 'belmemexTestDataFiller.vb

            FillCurrentTestEventNumData(template_ds, gmt_test_date_time, asset_UUID, asset_org_site)

            ' Save uses the Single overload, because the channel arrays were built as Single
            ' above.
            FillCurrentDynamicData(template_ds, ch1_array, ch2_array, ch3_array)

            FillCurrentScalarData(template_ds)

            ' Runs after every fill step, so the conversion sees the raw data rows just written.
            Dim java_t As New EmaxCalculations()
            java_t.ConvertRawBinaryToBase64(template_ds)

            ' In ADO.NET, AcceptChanges marks every row of this table as Unchanged, so this
            ' table's rows no longer count as pending changes when the dataset is handed on.
            template_ds.Tables("q_belmemex_spa_peak").AcceptChanges()
            '''' SAVE test ''''
            If save_data Then _
                    pdo_ref.createTest(template_ds, , , False)

            ' Stores the filled template back on ATD.com. The reload below still runs when
            ' save_data is False, using the same GMT time as both range bounds.
            If fill_dataset_only Then
                Me._ATD.com.m_TestDataTemplate = template_ds
            End If

            '' Refill the current dataset. ''
            ATD.com.m_TestDataDataSet = pdo_ref.getBelmeMexTestDataDataSet(ATD.com.m_AssetOrgSite, ATD.com.m_AssetUUID, ATD.com.m_BelmemexAssetSectionId, ATD.com.m_TestTypeId, ATD.com.m_GMTTestDateTime, ATD.com.m_GMTTestDateTime, False)
            ' Reached only after the reload has also succeeded.
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Writes rotor acquisition settings into belmemex_test_event_num_data by numeric field id. The
    ''' ids match those the change_ steps use against q_belmemex_test_event_num_data. Sample rate
    ''' (58) is written before sample count (45), as the inline note requires.
    ''' </summary>
    Private Sub FillCurrentTestEventNumData(ByRef test_data_template_dataset As DataSet, gmt_test_date_time As String, asset_UUID As String, asset_org_site As String)
        Try
            Dim tname As String = "belmemex_test_event_num_data"
            SetDataValue(test_data_template_dataset, tname, 58, ATD.RotEval.SampFreq) 'Sample Rate
            SetDataValue(test_data_template_dataset, tname, 45, ATD.RotEval.SampNum) 'Number of Samples - Must come after Sample Rate
            SetDataValue(test_data_template_dataset, tname, 10, ATD.RotEval.CarrierFreq) 'carrier Freq

            SetDataValue(test_data_template_dataset, tname, 94, ATD.RotEval.CurrentScaleFactorA)
            SetDataValue(test_data_template_dataset, tname, 162, ATD.RotEval.CurrentScaleFactorB)
            SetDataValue(test_data_template_dataset, tname, 163, ATD.RotEval.CurrentScaleFactorC)

            SetDataValue(test_data_template_dataset, tname, 93, ATD.RotEval.CurrentTransformer)
            SetDataValue(test_data_template_dataset, tname, 91, ATD.RotEval.ProbeSetting)
            SetDataValue(test_data_template_dataset, tname, 103, ATD.RotEval.WindowsFunction)  'Windows Function
            SetDataValue(test_data_template_dataset, tname, 174, ATD.power.Current_OffSet)

            ' Every row in the table, including rows filled earlier, gets the same event time and
            ' asset keys, which the template has no other way to carry.
            For Each row As DataRow In test_data_template_dataset.Tables(tname).Rows
                row.Item("gmt_event") = gmt_test_date_time
                row.Item("asset_UUID") = asset_UUID
                row.Item("asset_org_site") = asset_org_site

            Next row
        Catch ex As Exception
            ' Any failure reaches Save's catch, so Save returns False instead of saving a
            ' part-filled template.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Writes the rotor scalar results into mevent_num_data and then tags every row of that table
    ''' with class type 2 and a tech type.
    ''' </summary>
    Private Sub FillCurrentScalarData(ByRef test_data_template_dataset As DataSet)
        Try
            Dim tname As String = "mevent_num_data"
            SetDataValue(test_data_template_dataset, tname, 36, ATD.com.vType.MaxAmpFreq1_111)
            SetDataValue(test_data_template_dataset, tname, 131, ATD.com.vType.MaxAmpFreq2_112)
            SetDataValue(test_data_template_dataset, tname, 132, ATD.com.vType.MaxAmpFreq3_113)
            ' Speed is passed with its lc status and again as the extra value. The
            ' change_RotEval_Speed path passes 1 and 4 instead.
            SetDataValue(test_data_template_dataset, tname, 64, ATD.RotEval.Speed, ATD.RotEval.Speed_lc_status, ATD.RotEval.Speed) 'Speed

            ' With a zero speed status, slip goes in with only its own status; otherwise the extra
            ' argument 2 is added, matching change_RotEval_Slip.
            If ATD.RotEval.Speed_lc_status = 0 Then
                SetDataValue(test_data_template_dataset, tname, 5, ATD.RotEval.Slip, ATD.RotEval.Slip_lc_status) 'Slip %
            Else
                SetDataValue(test_data_template_dataset, tname, 5, ATD.RotEval.Slip, ATD.RotEval.Slip_lc_status, 2) 'Slip %
            End If


            SetDataValue(test_data_template_dataset, tname, 31, ATD.RotEval.FPFreq) 'FP Freq, Synchronous Speed
            ' The three speed amplitudes are stored with their sign flipped, so -12.5 is written
            ' as 12.5. change_RotEval_SpeedAmp flips them the same way.
            SetDataValue(test_data_template_dataset, tname, 30, ATD.RotEval.SpeedAmpA * -1) 'SpeedAmpA
            SetDataValue(test_data_template_dataset, tname, 129, ATD.RotEval.SpeedAmpB * -1) 'SpeedAmpB
            SetDataValue(test_data_template_dataset, tname, 130, ATD.RotEval.SpeedAmpC * -1) 'SpeedAmpC

            SetDataValue(test_data_template_dataset, tname, 57, ATD.com.vType.CurrentTotRMS1_32) '"Current Tot RMS 1", "CurrentTotRMS1_32", "Total Current RMS Phase 1 of at least two Line Currents (111hz + 2*Slip Freq)"
            SetDataValue(test_data_template_dataset, tname, 145, ATD.com.vType.CurrentTotRMS2_36)
            SetDataValue(test_data_template_dataset, tname, 146, ATD.com.vType.CurrentTotRMS3_40)

            SetDataValue(test_data_template_dataset, tname, 2, ATD.RotEval.PctFLA) 'Pct FLA

            SetDataValue(test_data_template_dataset, tname, 19, ATD.com.vType.CurrentTotRMSImbal_106)

            ' Tags every row, not only the ones just written.
            For Each row As DataRow In test_data_template_dataset.Tables(tname).Rows
                row.Item("lc_belmemex_class_type_id") = 2
                ' With no UI reference, tech type 9 is used; otherwise EmaxTechType derives it
                ' from the UI.
                If ATD.GetUIRef Is Nothing Then
                    row.Item("lc_belmemex_tech_type_id") = 9  'Default use MCE
                Else
                    row.Item("lc_belmemex_tech_type_id") = EmaxTechType.GetTechTypeId(ATD.GetUIRef)
                End If


            Next row
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Save calls this Single overload. Both overloads write the same three field ids into
    ''' belmemex_sp_raw_data.
    ''' </summary>
    Private Sub FillCurrentDynamicData(ByRef test_data_template_dataset As DataSet, ByRef phase1_array As Single(), ByRef phase2_array As Single(), ByRef phase3_array As Single())
        Try
            ' The three phases go to field ids 23, 127 and 128. The unit fields are stamped
            ' afterwards so that the rows these calls write are covered.
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, phase1_array, False) ' Phase 1 Raw Current
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, phase2_array, False) ' Phase 2 Raw Current
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, phase3_array, False) ' Phase 3 Raw Current
            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Values keep their Int32 type here instead of being widened to Single first.
    ''' </summary>
    Private Sub FillCurrentDynamicData(ByRef test_data_template_dataset As DataSet, ByRef phase1_array As Int32(), ByRef phase2_array As Int32(), ByRef phase3_array As Int32())
        Try
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 23, phase1_array, False) ' Phase 1 Raw Current
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 127, phase2_array, False) ' Phase 2 Raw Current
            SetRawData(test_data_template_dataset, "belmemex_sp_raw_data", 128, phase3_array, False) ' Phase 3 Raw Current
            fillSPRawDataXFields(test_data_template_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' These unit fields are fixed for every raw data row, whatever was measured. Nothing happens
    ''' if the template has no belmemex_sp_raw_data table.
    ''' </summary>
    Private Sub fillSPRawDataXFields(ByRef template_dataset As DataSet)
        ' Stamps every row present at this point, whether or not it came from the SetRawData
        ' calls.
        If template_dataset.Tables.Contains("belmemex_sp_raw_data") Then
            For Each row As DataRow In template_dataset.Tables("belmemex_sp_raw_data").Rows
                row.Item("x_eu_db_site") = "0000000000000000" 'site +uuid
                row.Item("x_eu_db_id") = 0 'asset_section_id
                row.Item("x_eu_type_code") = 30 '70 caldAAC 30/31 normalized              '  50 amp 40 ang
                row.Item("off_units") = 0
                row.Item("max_units") = 0.166666239500046
                ' Written as 2048 even when the phase arrays hold a different count.
                row.Item("number_of_samples") = 2048
            Next
        End If
    End Sub

#Region "Update Existing Test"

    ''' <summary>
    ''' For Rotor Eval: Speed changes
    ''' Speed, FPFreq, SpeedAmpA, SpeedAmpB, SpeedAmpC, Slip
    ''' </summary>
    Public Function Update_RotEval_SpeedChanged() As Boolean
        Try
            change_RotEval_Speed()
            change_RotEval_FPFreq()
            change_RotEval_SpeedAmp()
            change_RotEval_Slip()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    '''For Rotor Eval: Windows Functions Changed
    ''' WinFunction, SampNum, SampFreq, SpeedAmpA, SpeedAmpB, SpeedAmpC
    ''' </summary>
    Public Function Update_RotEval_WinFunctions() As Boolean
        ' Re-writes the window function, the sample settings and the speed amplitudes. As with the
        ' other Update_ functions, the step results are ignored.
        Try

            change_RotEval_WinFunctions()
            change_RotEval_SampNum()
            change_RotEval_SampFreq()
            change_RotEval_SpeedAmp()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' For Rotor Eval:  CT Ratio and Probe Settings
    ''' CurrentTransformer, Probesettings, CurrentScaleFactor, SampNum, SampFreq, FPFreq,
    ''' maxAmpFreq, PctFLA, CurrRms, CurrOffset, RawData
    ''' </summary>
    Public Function Update_RotEval_CorrectedDisplay() As Boolean
        ' Re-writes the probe, scaling, frequency, RMS, offset and raw data fields in turn. A step
        ' that fails or finds the test unsaved just returns False, and the rest still run.
        Try
            change_RotEval_CurrentTransformer()
            change_RotEval_ProbeSettings()
            change_RotEval_CurrentScaleFactors()
            change_RotEval_SampNum()
            change_RotEval_SampFreq()
            change_RotEval_FPFreq()
            change_RotEval_MaxAmpFreq()
            change_RotEval_PctFLA()
            change_RotEval_CurrentTotRMS()
            change_RotEval_CurrentOffSet()
            change_RotEval_RawData()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Like the other change_ steps, it edits the reloaded m_TestDataDataSet, not the template, and
    ''' does nothing but return False while m_IsTestSaved is False.
    ''' </summary>
    Private Function change_RotEval_PctFLA() As Boolean
        Try
            If ATD.com.m_IsTestSaved Then
                Dim test_dataset As Object = ATD.com.m_TestDataDataSet
                SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 2, ATD.RotEval.PctFLA)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Field 174 takes RotEval.Current_OffSet here, while Save fills the same id from
    ''' ATD.power.Current_OffSet.
    ''' </summary>
    Private Function change_RotEval_CurrentOffSet() As Boolean
        Try
            If ATD.com.m_IsTestSaved Then
                Dim test_dataset As Object = ATD.com.m_TestDataDataSet
                SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 174, ATD.RotEval.Current_OffSet)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function change_RotEval_SampNum() As Boolean
        Try
            If ATD.com.m_IsTestSaved Then
                Dim test_dataset As Object = ATD.com.m_TestDataDataSet
                SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 45, ATD.RotEval.SampNum)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_RotEval_SampFreq() As Boolean
        Try
            If ATD.com.m_IsTestSaved Then
                Dim test_dataset As Object = ATD.com.m_TestDataDataSet
                SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 58, ATD.RotEval.SampFreq)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other steps, this one also writes when the test is unsaved, as long as the UI's
    ''' test history tech type is 9. Any other tech type returns False, and a missing UI reference
    ''' throws, which is caught and also returns False.
    ''' </summary>
    Private Function change_RotEval_Speed() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                If ATD.GetUIRef.activeselection.testHistory.tech_type_id <> 9 Then Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            ' A nonzero speed status replaces the measured values: speed becomes 4, slip becomes
            ' 2, and slip takes the speed status. Slip is written now and again by
            ' Update_RotEval_SpeedChanged afterwards.
            If ATD.RotEval.Speed_lc_status <> 0 Then
                ATD.RotEval.Speed = 4
                ATD.RotEval.Slip_lc_status = ATD.RotEval.Speed_lc_status
                ATD.RotEval.Slip = 2
                change_RotEval_Slip()
            End If

            ' Status 0 writes the plain speed. Otherwise status 1 and extra value 4 go along with
            ' it.
            If ATD.RotEval.Speed_lc_status = 0 Then
                SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 64, ATD.RotEval.Speed)
            Else
                SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 64, ATD.RotEval.Speed, 1, 4)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Chooses the same two forms of the write as Save does for field 5, keyed on the speed status
    ''' rather than the slip status.
    ''' </summary>
    Private Function change_RotEval_Slip() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            If ATD.RotEval.Speed_lc_status = 0 Then
                SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 5, ATD.RotEval.Slip)
            Else
                SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 5, ATD.RotEval.Slip, 1, 2)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function change_RotEval_FPFreq() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 31, ATD.RotEval.FPFreq)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_RotEval_WinFunctions() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 103, ATD.RotEval.WindowsFunction)

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_RotEval_ProbeSettings() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 91, ATD.RotEval.ProbeSetting)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_RotEval_CurrentScaleFactors() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 94, ATD.RotEval.CurrentScaleFactorA)
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 162, ATD.RotEval.CurrentScaleFactorB)
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 163, ATD.RotEval.CurrentScaleFactorC)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function change_RotEval_CurrentTransformer() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_event_num_data", 93, ATD.RotEval.CurrentTransformer)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The sign flip matches Save, so A, B and C stay positive where the measured values are
    ''' negative.
    ''' </summary>
    Private Function change_RotEval_SpeedAmp() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 30, ATD.RotEval.SpeedAmpA * -1) 'amps
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 129, ATD.RotEval.SpeedAmpB * -1) 'amps
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 130, ATD.RotEval.SpeedAmpC * -1) 'amps

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function change_RotEval_MaxAmpFreq() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 36, ATD.com.vType.MaxAmpFreq1_111) 'max amp Freq A 
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 131, ATD.com.vType.MaxAmpFreq2_112)
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 132, ATD.com.vType.MaxAmpFreq3_113)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function change_RotEval_CurrentTotRMS() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If

            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 57, ATD.com.vType.CurrentTotRMS1_32)
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 145, ATD.com.vType.CurrentTotRMS2_36)
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 146, ATD.com.vType.CurrentTotRMS3_40)
            SetDataValue(test_dataset, "q_belmemex_test_scalar_data", 19, ATD.com.vType.CurrentTotRMSImbal_106)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the three phase arrays the same way Save does and writes them to
    ''' q_belmemex_test_raw_data under the same ids 23, 127 and 128. The unit-field stamping and the
    ''' base64 conversion are not repeated here.
    ''' </summary>
    Private Function change_RotEval_RawData() As Boolean
        Try
            If ATD.com.m_IsTestSaved = False Then
                Return False
            End If
            Dim test_dataset As Object = ATD.com.m_TestDataDataSet
            Dim raw_data_array As Int32() = CType(ATD.RotEval.rawData, Int32())

            ' Same bound as in Save: 6144 values give 2048 samples, and an empty array leaves the
            ' loop idle.
            Dim sample_size As Integer = CInt((UBound(raw_data_array) + 1) / 3 - 1)
            Dim i As Integer
            Dim ch1_array(sample_size) As Single
            Dim ch2_array(sample_size) As Single
            Dim ch3_array(sample_size) As Single

            For i = 0 To sample_size
                ch1_array(i) = raw_data_array(i * 3 + 0)
                ch2_array(i) = raw_data_array(i * 3 + 1)
                ch3_array(i) = raw_data_array(i * 3 + 2)
            Next i

            SetRawData(test_dataset, "q_belmemex_test_raw_data", 23, ch1_array, False) 'ch1
            SetRawData(test_dataset, "q_belmemex_test_raw_data", 127, ch2_array, False) 'ch2
            SetRawData(test_dataset, "q_belmemex_test_raw_data", 128, ch3_array, False) 'ch3
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region


End Class
