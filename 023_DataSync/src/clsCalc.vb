Public Class clsCalc

    ''' <summary>
    ''' Reads row 1 at column n - 1 for n = 6, 12 and 120. Nothing changes when test_completed is
    ''' below 12. PI is checked only when test_completed is exactly 120.
    ''' </summary>
    Public Shared Sub PIDAStatusCheck(ByRef test_results(,) As String, ByVal over_range_val As Integer, ByVal test_completed As Integer, ByRef pi_data_status As Integer, ByRef da_data_status As Integer)
        'Declaration
        Dim test_result_col As Integer

        'Test: Check for the completion of test in test sequence
        If test_completed >= 12 Then


            'Integrity checking
            If test_completed >= 12 Then
                test_result_col = 6
                ' A reading at or below 0, or at or above over_range_val, sets status 2. CDbl
                ' throws on text that is not a number.
                If CDbl(test_results(1, test_result_col - 1)) <= 0 Or CDbl(test_results(1, test_result_col - 1)) >= over_range_val Then
                    da_data_status = 2   'DIELECTRIC ABSORPTION Diagnostic Alarm
                End If
                test_result_col = 12
                If CDbl(test_results(1, test_result_col - 1)) <= 0 Or CDbl(test_results(1, test_result_col - 1)) >= over_range_val Then
                    da_data_status = 2
                End If
                'Integrity checking result
                If da_data_status = 1 Then
                    ' A 1 becomes 0 only when neither reading failed. A 2, whether passed in or
                    ' set above, stays.
                    da_data_status = 0
                End If
            End If

            'Test: Check for the completion of test in test sequence
            'Integrity checking - cont.
            If test_completed = 120 Then
                test_result_col = 12
                If CDbl(test_results(1, test_result_col - 1)) <= 0 Or CDbl(test_results(1, test_result_col - 1)) >= over_range_val Then
                    pi_data_status = 2   'Polarization Index Diagnostic Alarm
                End If
                test_result_col = 120
                If CDbl(test_results(1, test_result_col - 1)) <= 0 Or CDbl(test_results(1, test_result_col - 1)) >= over_range_val Then
                    pi_data_status = 2
                End If
                'Integrity checking result
                If pi_data_status = 1 Then
                    pi_data_status = 0
                End If
            End If

        End If

    End Sub
    Public Shared Function CalcDARatio(ByRef test_results(,) As String) As Single
        ' DA and PI calculations
        Dim da_ratio As Single
        ' Reading at index 11 over index 5: 600 / 400 = 1.5. Double division by zero gives
        ' Infinity or NaN rather than throwing.
        da_ratio = CDbl(test_results(1, 12 - 1)) / CDbl(test_results(1, 6 - 1))
        Return da_ratio
    End Function
    Public Shared Function CalcPIIndex(ByRef test_results(,) As String) As Single
        'DA and PI calculations
        Dim pi_index As Single
        ' Reading at index 119 over index 11: 1500 / 600 = 2.5.
        pi_index = CDbl(test_results(1, 120 - 1)) / CDbl(test_results(1, 12 - 1))
        Return pi_index
    End Function

End Class
