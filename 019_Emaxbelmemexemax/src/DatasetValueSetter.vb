''' <summary>
''' Provides functions for setting single values in an ActiveTestData or ATDLive dataset object
''' </summary>
Public Class DatasetValueSetter

    ''' <summary>
    ''' Writes into the first row whose belmemex_mloc_type_id matches. lc_status is ByRef, so the
    ''' caller sees 1 when the value could not be parsed. Returns True whenever a row matched, even
    ''' with status 1. Returns False when no row matched or after an error shown by
    ''' Debug.DisplayError.
    ''' </summary>
    Public Shared Function SetDataValue(ByRef incoming_dataset As DataSet, ByVal table_name As String, ByVal belmemex_mloc_type_id As Integer, ByVal value_to_set As Object, Optional ByRef lc_status As Short = 0, Optional ByVal lc_status_display As Integer = 0) As Boolean
        Try
            'look for a matching row
            Dim matching_rows() As System.Data.DataRow = incoming_dataset.Tables.Item(table_name).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If matching_rows.Length > 0 Then
                'we can set the value at matching_rows[0]!

                If matching_rows.Length > 1 Then
                    Dim matches_found_message As String = matching_rows.Length & " items sharing the same belmemex_mloc_type_id " & belmemex_mloc_type_id & "were found in table " & table_name & ":" & vbCrLf & vbCrLf
                    For i As Short = 0 To matching_rows.Length - 1
                        matches_found_message += "Item " & i + 1
                        matches_found_message += "belmemex_mloc_id : " & matching_rows(i)("belmemex_mloc_id") & vbCrLf
                        matches_found_message += "belmemex_mloc_type_id : " & matching_rows(i)("belmemex_mloc_type_id") & vbCrLf
                        matches_found_message += "belmemex_ml_name : " & matching_rows(i)("belmemex_ml_name") & vbCrLf & vbCrLf
                    Next
                End If

                Dim newVal As Double

                Try
                    newVal = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(value_to_set)

                    ' NaN is handled like an unparsable value, and the forced display code 2
                    ' replaces whatever the caller passed in.
                    If Double.IsNaN(newVal) Then
                        lc_status = 1
                        lc_status_display = 2
                    End If
                Catch ex As Exception
                    lc_status = 1
                    lc_status_display = 2
                End Try

                ' Tables without an lc_status column still get data_value written; only the flag
                ' is skipped.
                If incoming_dataset.Tables.Item(table_name).Columns.Contains("lc_status") Then
                    matching_rows(0)("lc_status") = lc_status
                End If

                ' A status other than 0 or 1 leaves data_value untouched.
                Select Case lc_status
                    Case 0
                        ' The branch follows the type of the value already in the cell, not the
                        ' column type, so a DBNull cell takes the Else branch.
                        If TypeOf matching_rows(0)("data_value") Is Double Then
                            matching_rows(0)("data_value") = newVal

                        ElseIf TypeOf matching_rows(0)("data_value") Is Single Then

                            matching_rows(0)("data_value") = newVal

                        ElseIf TypeOf matching_rows(0)("data_value") Is String Then

                            matching_rows(0)("data_value") = Global.belmemex.util.MultiLang.ParseNumberToString(newVal)

                        Else
                            matching_rows(0)("data_value") = newVal
                        End If

                    Case 1
                        'trending or communication error
                        matching_rows(0)("data_value") = lc_status_display
                End Select

                Return True

            Else

                'no match, so do nothing
                lc_status = 0

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Function

    Public Shared Function SetRawData(ByRef incoming_dataset As DataSet, ByVal table_name As String, ByVal belmemex_mloc_type_id As Integer, ByVal value_to_set As Object, Optional ByVal convert__int32_to_single As Boolean = False) As Boolean
        Try

            Dim float_array() As Single

            ' value_to_set must be a zero-based array. Elements above 16,777,216 may lose
            ' precision as Single, and UBound 9 gives a length of 10.
            If convert__int32_to_single Then
                Dim arr_len As Int32 = UBound(value_to_set) + 0 + 1
                ReDim float_array(arr_len - 1)
                For i As Int32 = 0 To arr_len - 1
                    float_array(i) = value_to_set(i + 0)
                Next
            End If

            'look for a matching row
            Dim matching_rows() As System.Data.DataRow = incoming_dataset.Tables.Item(table_name).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            ' With no match the function ends without a Return and yields False. Any conversion
            ' above has already run by this point.
            If matching_rows.Length > 0 Then
                'we can set the value at matching_rows[0]!

                If convert__int32_to_single Then
                    matching_rows(0)("raw_data") = float_array
                Else
                    matching_rows(0)("raw_data") = value_to_set
                End If

                Return True

            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
