''' <summary>
''' Turns captured raw waveform samples into per-period RMS values for inrush voltage and current,
''' and builds derived voltage channels from channels 0, 2 and 4. Both inrush functions scale each
''' sample, collect samp_freq_factor consecutive samples as one period, and store that period's RMS
''' as one output value. The line-to-line routines grow the caller's test data array to nine entries
''' and fill entries 6 to 8. The DC variant first reads channel configuration tables to choose how
''' entry 6 is formed. CalculateMissingCurrent rebuilds one phase current from the other two so that
''' the three sum to zero.
''' </summary>
Public Class InRushCalculations
	Public Shared Function CalcInRushVoltage(ByVal active_test_data As ZenroLin.belmemex.emax.ActiveTestData, ByRef raw_data_array() As Double, _
											 ByVal samp_num As Long, ByVal carrier_freq As Single, _
											 ByVal samp_freq_factor As Integer, ByVal cal_val_used As Single, ByVal pt_scale As Single, _
											 ByVal channel_index As Integer, ByRef inrush_data_array() As Double, ByRef current_offSet As Single, Optional ByVal power_type As Short = 1) As Boolean
		Const METHOD_NAME As String = ""
		Dim success As Boolean = True
		Try

			Dim i As Long
			Dim j As Long
			Dim sample_dexcur As Boolean = True
			Dim sample_offSet As Integer
			' The caller's output array is replaced with one entry per period, so its length is
			' samp_num and any earlier contents are lost.
			ReDim inrush_data_array(samp_num - 1)
			Dim current_period_array(samp_freq_factor - 1) As Double
			Dim raw_data_array_index_for_offset As Integer
			' check for user selection offset
			If active_test_data.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.UserSelected And active_test_data.inrush.CaptureLength = 1 Then
				' Only a user-selected capture of length 1 moves the start point. For example, an
				' offset of 2 with SampFreq 1000 skips the first 2000 raw samples.
				raw_data_array_index_for_offset = active_test_data.inrush.UserSelectedData_Offset * active_test_data.inrush.SampFreq
			End If
			For i = 0 To samp_num - 1
				For j = 0 To samp_freq_factor - 1
					Try
						' For example, with samp_freq_factor 64, i = 3, j = 5 and no offset, the
						' index is 197. If the index is out of range, the inner Catch leaves this
						' slot with its value from the previous period, or 0 in the first period.
						sample_offSet = samp_freq_factor * i + j + raw_data_array_index_for_offset
						' A calibration value of 0 passes the raw sample through unscaled, which
						' also avoids dividing by zero.
						If cal_val_used = 0 Then
							current_period_array(j) = raw_data_array(sample_offSet)
						Else
							' The sample and the offset are both scaled by pt_scale /
							' cal_val_used. For example, raw 1.0, offset 0.5, pt_scale 100 and cal
							' 2 give 50 + 25 = 75.
							current_period_array(j) = (raw_data_array(sample_offSet) * pt_scale / cal_val_used) + (current_offSet * pt_scale / cal_val_used)
						End If
					Catch exc As Exception
					End Try
				Next
				If power_type = 1 Then
					' Value is not altered 
				End If
				' The RMS is taken over exactly samp_freq_factor entries, which is one period of
				' samples.
				inrush_data_array(i) = MfcLibrary.CalcRMS(current_period_array, samp_freq_factor)
			Next
			' success starts True, so this Or leaves it True; only the outer Catch turns it False.
			success = success Or sample_dexcur
		Catch exc As Exception
			Debug.DisplayError(exc, "")
			success = False
		End Try
		Return success
	End Function

	''' <summary>
	''' Follows the same steps as CalcInRushVoltage but scales with ct_scale in place of pt_scale.
	''' </summary>
	Public Shared Function CalcInRushCurrent(ByVal active_test_data As ZenroLin.belmemex.emax.ActiveTestData, ByRef raw_data_array() As Double, _
											 ByVal samp_num As Long, ByVal carrier_freq As Single, _
											 ByVal samp_freq_factor As Integer, ByVal cal_val_used As Single, ByVal ct_scale As Single, _
											 ByVal channel_index As Integer, ByRef inrush_data_array() As Double, ByRef current_offSet As Single, Optional ByVal power_type As Short = 1) As Boolean
		Const METHOD_NAME As String = ""
		Dim success As Boolean = True
		Try

			Dim i As Long
			Dim j As Long
			Dim sample_dexcur As Boolean = True
			Dim sample_offSet As Integer
			ReDim inrush_data_array(samp_num - 1)
			Dim current_period_array(samp_freq_factor - 1) As Double
			Dim raw_data_array_index_for_offset As Integer
			' check for user selection offset
			If active_test_data.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.UserSelected And active_test_data.inrush.CaptureLength = 1 Then
				' The same user-selected offset rule as the voltage path applies, so both paths
				' start at the same raw index.
				raw_data_array_index_for_offset = active_test_data.inrush.UserSelectedData_Offset * active_test_data.inrush.SampFreq
			End If
			For i = 0 To samp_num - 1
				For j = 0 To samp_freq_factor - 1
					Try
						sample_offSet = samp_freq_factor * i + j + raw_data_array_index_for_offset
						If cal_val_used = 0 Then
							current_period_array(j) = raw_data_array(sample_offSet)
						Else
							' For example, raw 2.0, offset 0, ct_scale 50 and cal 4 give 25.
							current_period_array(j) = (raw_data_array(sample_offSet) * ct_scale / cal_val_used) + (current_offSet * ct_scale / cal_val_used)
						End If
					Catch exc As Exception
					End Try
				Next
				If power_type = 1 Then
					' Value is not altered 
				End If
				inrush_data_array(i) = MfcLibrary.CalcRMS(current_period_array, samp_freq_factor)
			Next
			success = success Or sample_dexcur
		Catch exc As Exception
			Debug.DisplayError(exc, "")
			success = False
		End Try
		Return success
	End Function


    ''' <summary>
    ''' Calc Dc ln to ln.
    ''' </summary>
    Public Shared Sub CalculateDCLineToLine(ByRef test_data_array() As Object, ByVal scm_config_dataset As DataSet, ByVal test_section As String, ByVal test_type_id As String)
        Dim app_type As String = ""
        Dim key_message As String
        Dim key_name As String
        Dim key_value As String
        Dim c_dataTable As DataTable = scm_config_dataset.Tables("q_belmemex_channel_num_data")

        Try
            Dim slot As String = "1"
            Dim channels As String
            Dim application_type As String
            Dim dt_BELMEMEXChannels As DataTable = Global.belmemex.util.General.hasValidApplicationType(test_type_id, test_section, scm_config_dataset.Tables("q_belmemex_channel_items"), scm_config_dataset)

            ' Each Voltage row for channels 1 to 12 sets slot to its group of three channels, and
            ' a later row overrides an earlier one. If no row matches, slot stays "1".
            For Each row1 As DataRow In dt_BELMEMEXChannels.Rows

                channels = row1.Item("channels").ToString
                application_type = row1.Item("application_type").ToString

                Select Case channels
                    Case "1", "2", "3"
                        If application_type = "Voltage" Then
                            slot = "1"
                        End If

                    Case "4", "5", "6"
                        If application_type = "Voltage" Then
                            slot = "2"
                        End If

                    Case "7", "8", "9"
                        If application_type = "Voltage" Then
                            slot = "3"
                        End If

                    Case "10", "11", "12"
                        If application_type = "Voltage" Then
                            slot = "4"
                        End If

                    Case Else

                End Select


            Next

            'DC LINE to LINE//////////////////////////////////////////////////////////////////////////////////
            key_message = "CalculateDCVoltagePhaseNeutralfromPhasePhaseVoltages" + vbLf + "No" + vbLf + "Yes"
            key_name = "CalculateDCVoltagePhaseNeutralfromPhasePhaseVoltages"
            key_value = "No"

            ' key_message and key_name are built but not read afterwards; only key_value serves as
            ' the fallback.
            Dim row As DataRow = c_dataTable.Rows.Cast(Of Object).Where(Function(column) column("ts_nc_id") = "8" And _
				column("slot") = slot And _
				column("data_value") = "2").FirstOrDefault()
			'The value for c_data_table is command_id=8, slot,  data_value=2
			If Not IsNothing(row) Then
				app_type = "Yes"
			End If
			' With no matching configuration row, app_type falls back to key_value, "No".
			If (app_type Is "") Then
				app_type = key_value
			End If
			' The sample count comes from channel 0, so channel 2 must hold at least this many
			' samples for the "No" branch.
			Dim num_of_samples As Integer = test_data_array(0).length
			'resize
			ReDim Preserve test_data_array(8)
			' ReDim Preserve keeps the existing channel arrays; entries 6 to 8 receive the new
			' arrays built below.
			Dim line_neutral_voltageA(num_of_samples - 1) As Object
			Dim line_neutral_voltageB(num_of_samples - 1) As Object
			Dim line_neutral_voltageC(num_of_samples - 1) As Object


			' "Yes" copies channel 0 into A; otherwise A is channel 0 plus channel 2. In both
			' cases B and C are all zeros.
			If (app_type = "Yes") Then
				For index As Integer = 0 To num_of_samples - 1
					line_neutral_voltageA(index) = test_data_array(0)(index)
					line_neutral_voltageB(index) = 0
					line_neutral_voltageC(index) = 0
				Next
			Else
				For index As Integer = 0 To num_of_samples - 1
					line_neutral_voltageA(index) = test_data_array(0)(index) + test_data_array(2)(index)
					line_neutral_voltageB(index) = 0
					line_neutral_voltageC(index) = 0
				Next
			End If
			test_data_array(6) = line_neutral_voltageA
			test_data_array(7) = line_neutral_voltageB
			test_data_array(8) = line_neutral_voltageC
        Catch exc As Exception
            Debug.DisplayError(exc, "")
        End Try

    End Sub

	Public Shared Sub CalculateLineToLine(ByRef test_data_array() As Object)
		Try
			' Channels 0, 2 and 4 must all be present and at least as long as channel 0.
			Dim num_of_samples As Integer = test_data_array(0).length
			'resize
			ReDim Preserve test_data_array(8)
			Dim line_neutral_voltageA(num_of_samples - 1) As Object
			Dim line_neutral_voltageB(num_of_samples - 1) As Object
			Dim line_neutral_voltageC(num_of_samples - 1) As Object
			For index As Integer = 0 To num_of_samples - 1
				' Each output is the difference of two inputs, so A + B + C is 0 at every sample.
				' For example, inputs 120, -60 and -60 give 180, 0 and -180.
				line_neutral_voltageA(index) = test_data_array(0)(index) - test_data_array(2)(index)
				line_neutral_voltageB(index) = test_data_array(2)(index) - test_data_array(4)(index)
				line_neutral_voltageC(index) = test_data_array(4)(index) - test_data_array(0)(index)
			Next
			test_data_array(6) = line_neutral_voltageA
			test_data_array(7) = line_neutral_voltageB
			test_data_array(8) = line_neutral_voltageC
		Catch exc As Exception
			Debug.DisplayError(exc, "")
		End Try
	End Sub

	Public Shared Sub CalculateMissingCurrent(ByRef current_one_data() As Double, _
		ByRef current_two_data() As Double, _
		ByRef current_three_data() As Double, _
		ByVal missing_current As Integer)
		' The missing_current value 1, 2 or 3 chooses which array is overwritten in place; any
		' other value changes nothing.
		Select Case missing_current
			Case 1
				For index As Integer = 0 To current_one_data.Length - 1
					' For example, currents of 3 and -1 on phases two and three give -2 on phase
					' one. The other arrays must be at least as long as the one being written.
					current_one_data(index) = (-1 * (current_two_data(index))) - (current_three_data(index))
				Next
			Case 2
				For index As Integer = 0 To current_two_data.Length - 1
					current_two_data(index) = (-1 * (current_one_data(index))) - (current_three_data(index))
				Next
			Case 3
				For index As Integer = 0 To current_three_data.Length - 1
					current_three_data(index) = (-1 * (current_two_data(index))) - (current_one_data(index))
				Next
			Case Else
		End Select
	End Sub

End Class
