''' <summary>
''' Turns captured counts into engineering units before the calculations: each sample plus the DC
''' offset, times the transformer ratio (CT for currents, PT for voltages), over the channel's scale
''' factor (probe calibration: counts a volt or an amp), as the demodulation and in-rush code scales.
''' Power captures interleave six channels per sample (V1, Ia, V2, Ib, V3, Ic, as RawDataFormatter lays
''' them out); current captures interleave three (Ia, Ib, Ic) or hold one.
''' The SCM (EAM) forms take the same factors; their channel set-up data set names the slots.
''' </summary>
Public Class RawDataAdjustment

    Private Shared Function ToDoubles(ByVal raw As Object) As Double()
        If raw Is Nothing Then Return Nothing
        Dim source As Array = CType(raw, Array)
        Dim result(source.Length - 1) As Double
        For i As Integer = 0 To source.Length - 1
            result(i) = CDbl(source.GetValue(i))
        Next
        Return result
    End Function

    ''' <summary>Six-channel power data (V1, Ia, V2, Ib, V3, Ic per sample) in volts and amps.</summary>
    Public Shared Function AdjustPowerData(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                           ByVal v_scale_a As Double, ByVal v_scale_b As Double, ByVal v_scale_c As Double,
                                           ByVal c_scale_a As Double, ByVal c_scale_b As Double, ByVal c_scale_c As Double,
                                           ByVal current_transformer As Single, ByVal potential_transformer As Single,
                                           Optional ByVal current_offset As Single = 0, Optional ByVal voltage_offset As Single = 0,
                                           Optional ByVal power_type As Short = 1, Optional ByVal data_mode As Mode = Mode.DEM) As Boolean
        Try
            Dim values = ToDoubles(raw_data)
            If values Is Nothing OrElse values.Length < 6 Then Return False
            Dim pt As Double = If(potential_transformer = 0, 1, potential_transformer)
            Dim ct As Double = If(current_transformer = 0, 1, current_transformer)
            Dim factors() As Double = {pt / v_scale_a, ct / c_scale_a, pt / v_scale_b, ct / c_scale_b, pt / v_scale_c, ct / c_scale_c}
            Dim offsets() As Double = {voltage_offset, current_offset, voltage_offset, current_offset, voltage_offset, current_offset}
            Dim result(values.Length - 1) As Double
            For i As Integer = 0 To values.Length - 1
                result(i) = (values(i) + offsets(i Mod 6)) * factors(i Mod 6)
            Next
            adjusted_data = result
            EmaxCalculations.LogCalculation("AdjustPowerData", True, data_mode)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "AdjustPowerData")
            Return False
        End Try
    End Function

    ''' <summary>Three-channel (Ia, Ib, Ic per sample) or one-channel current data in amps.</summary>
    Public Shared Function AdjustCurrentData(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                             ByVal c_scale_a As Single, ByVal c_scale_b As Single, ByVal c_scale_c As Single,
                                             ByVal current_transformer As Single, ByVal current_offset As Object,
                                             Optional ByVal power_type As Short = 1, Optional ByVal data_mode As Mode = Mode.DEM) As Boolean
        ' The eccentricity calculation passes its mode where the offset goes: its data carry no offset.
        Dim offset As Single = If(TypeOf current_offset Is Mode, 0, CSng(current_offset))
        Try
            Dim values = ToDoubles(raw_data)
            If values Is Nothing OrElse values.Length = 0 Then Return False
            Dim ct As Double = If(current_transformer = 0, 1, current_transformer)
            Dim factors() As Double = {ct / c_scale_a, ct / c_scale_b, ct / c_scale_c}
            Dim result(values.Length - 1) As Double
            For i As Integer = 0 To values.Length - 1
                result(i) = (values(i) + offset) * factors(i Mod 3)
            Next
            adjusted_data = result
            EmaxCalculations.LogCalculation("AdjustCurrentData", True, data_mode)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "AdjustCurrentData")
            Return False
        End Try
    End Function

    ''' <summary>The adjusted current samples as the charts take them (the three channels, interleaved), sample_count samples.</summary>
    Public Shared Function CurrentDataForCharting(ByVal adjusted_data As Object, ByRef chart_data As Object, ByVal sample_count As Long) As Boolean
        Dim values = ToDoubles(adjusted_data)
        If values Is Nothing OrElse values.Length = 0 Then Return False
        Dim count As Long = Math.Min(values.Length, Math.Max(sample_count * 3, 1))
        If sample_count <= 0 Then count = values.Length
        Dim result(CInt(count) - 1) As Double
        Array.Copy(values, result, CInt(count))
        chart_data = result
        Return True
    End Function

    ''' <summary>SCM (EAM) power data: the same adjustment with the factors the channel set-up gave.</summary>
    Public Shared Function EAMAdjustPowerDataSCM(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                                 ByVal v_scale_a As Double, ByVal v_scale_b As Double, ByVal v_scale_c As Double,
                                                 ByVal c_scale_a As Double, ByVal c_scale_b As Double, ByVal c_scale_c As Double,
                                                 ByVal current_transformer As Single, ByVal potential_transformer As Single,
                                                 ByVal current_offset As Single, ByVal voltage_offset As Single,
                                                 ByVal scm_config_dataset As DataSet, ByVal section_id As Object, ByVal test_type_id As Object,
                                                 ByVal power_type As Short, ByVal data_mode As Mode, Optional ByVal atd As ActiveTestData = Nothing) As Boolean
        Return AdjustPowerData(raw_data, adjusted_data, v_scale_a, v_scale_b, v_scale_c, c_scale_a, c_scale_b, c_scale_c,
                               current_transformer, potential_transformer, current_offset, voltage_offset, power_type, data_mode)
    End Function

    ''' <summary>SCM (EAM) DC power data (in-rush test 22): the same adjustment.</summary>
    Public Shared Function EAMDCAdjustPowerDataSCM(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                                   ByVal v_scale_a As Double, ByVal v_scale_b As Double, ByVal v_scale_c As Double,
                                                   ByVal c_scale_a As Double, ByVal c_scale_b As Double, ByVal c_scale_c As Double,
                                                   ByVal current_transformer As Single, ByVal potential_transformer As Single,
                                                   ByVal current_offset As Single, ByVal voltage_offset As Single,
                                                   ByVal scm_config_dataset As DataSet, ByVal section_id As Object, ByVal test_type_id As Object,
                                                   ByVal power_type As Short, ByVal data_mode As Mode, Optional ByVal atd As ActiveTestData = Nothing) As Boolean
        Return AdjustPowerData(raw_data, adjusted_data, v_scale_a, v_scale_b, v_scale_c, c_scale_a, c_scale_b, c_scale_c,
                               current_transformer, potential_transformer, current_offset, voltage_offset, power_type, data_mode)
    End Function

    ''' <summary>SCM (EAM) current data: the same adjustment.</summary>
    Public Shared Function EAMAdjustCurrentDataSCM(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                                   ByVal c_scale_a As Single, ByVal c_scale_b As Single, ByVal c_scale_c As Single,
                                                   ByVal current_transformer As Single, ByVal current_offset As Single,
                                                   ByVal scm_config_dataset As DataSet, ByVal section_id As Object, ByVal test_type_id As Object,
                                                   ByVal power_type As Short, ByVal data_mode As Mode) As Boolean
        Return AdjustCurrentData(raw_data, adjusted_data, c_scale_a, c_scale_b, c_scale_c, current_transformer, current_offset, power_type, data_mode)
    End Function

    ''' <summary>SCM (EAM) demodulation current (one channel): the same adjustment.</summary>
    Public Shared Function EAMAdjustDemodCurrentDataSCM(ByVal raw_data As Object, ByRef adjusted_data As Object,
                                                        ByVal c_scale_a As Single, ByVal c_scale_b As Single, ByVal c_scale_c As Single,
                                                        ByVal current_transformer As Single, ByVal current_offset As Single,
                                                        ByVal scm_config_dataset As DataSet, ByVal section_id As Object, ByVal test_type_id As Object,
                                                        ByVal power_type As Short, ByVal data_mode As Mode) As Boolean
        Return AdjustCurrentData(raw_data, adjusted_data, c_scale_a, c_scale_a, c_scale_a, current_transformer, current_offset, power_type, data_mode)
    End Function

    ''' <summary>
    ''' The capture slots of the section's current and voltage channels, from the channel set-up rows
    ''' (q_belmemex_channel_num_data) whose data_code is CT_SLOT and PT_SLOT; the values stay as given
    ''' when the set-up has none.
    ''' </summary>
    Public Shared Function getVoltageAndCurrentSlots(ByVal test_type_id As Object, ByVal section_id As Object, ByVal scm_config_dataset As DataSet,
                                                     ByRef ct_slot As String, ByRef pt_slot As String, ByVal segment_dataset As DataSet) As Boolean
        If scm_config_dataset Is Nothing OrElse Not scm_config_dataset.Tables.Contains("q_belmemex_channel_num_data") Then Return False
        For Each row As DataRow In scm_config_dataset.Tables("q_belmemex_channel_num_data").Rows
            Select Case CStr(row("data_code"))
                Case "CT_SLOT" : ct_slot = CStr(row("data_value"))
                Case "PT_SLOT" : pt_slot = CStr(row("data_value"))
            End Select
        Next
        Return True
    End Function
End Class
