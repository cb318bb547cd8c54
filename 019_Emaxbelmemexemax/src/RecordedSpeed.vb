' Looks up the most recent recorded speed for the active test's asset, within a time window that
' ends at the test's own GMT time. LastSpeedTaken tries one test type after another and formats
' each window's bounds with GetTestDateTime. It then asks getScalarDataMLocValue to query the
' database object held by ActiveTestData through a late-bound call. The test type that supplied
' the value is handed back through the ByRef argument, and a speed of 0 with type 0 means nothing
' was found.
Imports ZenroLin.belmemex.emax

Public Class RecordedSpeed

    Private _atd As ActiveTestData

    Sub New(ByRef atd As ActiveTestData)
        _atd = atd
    End Sub
    ''' <summary>
    ''' within_these_minutes is added to the test time to get the window start, so the default of
    ''' -20 searches the 20 minutes up to the test.
    ''' </summary>
    Public Function LastSpeedTaken(ByRef ret_speed_test_type_id As Integer, Optional within_these_minutes As Integer = -20) As Single

        Dim v_last_speed_taken As Single
        Dim v_pdo_ref = _atd.GetUIRef
        Dim v_pdo_db_ref = _atd.GetPDORef

        ' With no type id, GetTestDateTime keeps only the first 19 characters of the stored GMT
        ' string before CDate parses it.
        Dim v_search_date As DateTime = CDate(GetTestDateTime(CType(_atd.com.m_GMTTestDateTime, String)))

        ' The start is turned back into text in the current culture's format and reparsed by
        ' GetTestDateTime below.
        Dim v_min_test_date = CType(v_search_date.AddMinutes(within_these_minutes), String)

        ' Three stages in order: a Speed record for asset types 1 to 3, then an OffLine or
        ' DirectCurrent record chosen by asset type, then a fallback that reports nothing found. A
        ' stage that finds a value returns at once.
        For i = 0 To 2
            Select Case i
                Case 0
                    Select Case (_atd.com.m_AssetTypeID)
                        Case "1", "2", "3"
                            ret_speed_test_type_id = BelmemexTestTypes.Speed
                            Dim min_speed_test_date = GetTestDateTime(v_min_test_date, ret_speed_test_type_id)
                            Dim max_speed_test_date = GetTestDateTime(CStr(v_search_date), ret_speed_test_type_id)

                            Dim return_speed_value As Single
                            If getScalarDataMLocValue(v_pdo_db_ref,
                                                      _atd.com.m_AssetUUID,
                                                      _atd.com.m_BelmemexAssetSectionId,
                                                      ret_speed_test_type_id,
                                                      min_speed_test_date,
                                                      max_speed_test_date,
                                                      return_speed_value) Then
                                ' A zero or negative Speed value is ignored and the next stage is
                                ' tried.
                                If return_speed_value > 0 Then
                                    v_last_speed_taken = return_speed_value
                                    Return v_last_speed_taken
                                End If
                            End If
                    End Select
                Case 1

                    Select Case (_atd.com.m_TestTypeId)
                        ' When the active test is itself OffLine, the second stage is skipped.
                        Case BelmemexTestTypes.OffLine
                        Case Else
                            ' Any asset type outside both lists leaves ret_speed_test_type_id as
                            ' the caller passed it, and that value is used for the query.
                            Select Case (_atd.com.m_AssetTypeID)
                                Case "1", "2", "3", "5", "6", "7"
                                    ret_speed_test_type_id = BelmemexTestTypes.OffLine
                                Case "4", "8"
                                    ret_speed_test_type_id = BelmemexTestTypes.DirectCurrent
                            End Select
                            Dim min_speed_test_date = GetTestDateTime(v_min_test_date, ret_speed_test_type_id)
                            Dim max_speed_test_date = GetTestDateTime(CStr(v_search_date), ret_speed_test_type_id)

                            Dim return_speed_value As Single
                            If getScalarDataMLocValue(v_pdo_db_ref,
                                                      _atd.com.m_AssetUUID,
                                                      _atd.com.m_BelmemexAssetSectionId,
                                                      ret_speed_test_type_id,
                                                      min_speed_test_date,
                                                      max_speed_test_date,
                                                      return_speed_value) Then
                                ' Unlike the Speed stage, any value found here is returned, zero
                                ' included.
                                v_last_speed_taken = return_speed_value
                                Return v_last_speed_taken
                            End If
                    End Select
                ' Reached only when neither stage returned; reports type 0 and speed 0.
                Case 2
                    ret_speed_test_type_id = 0
                    v_last_speed_taken = 0
                    Return v_last_speed_taken
            End Select
        Next i

        EmaxCalculations.LogCalculation("GetLastSpeedTaken", 0, _atd.com.m_Mode)

        Return v_last_speed_taken
    End Function
    ''' <summary>
    ''' Returns True only when the query gives a q_belmemex_test_scalar_data table with at least one
    ''' row whose first data_value converts to Single. Every exception is swallowed, leaving False
    ''' with return_speed_value at 0.
    ''' </summary>
    Private Function getScalarDataMLocValue(ByRef pdo_obj As Object,
                                        asset_uuid As String, belmemex_as_sect_id As String, test_type_id As String,
                                        min_test_date As String, max_test_date As String,
                                        ByRef return_speed_value As Single) As Boolean

        Dim v_return_value As Boolean = False
        return_speed_value = 0

        Try
            Dim pdo_data As New DataSet

            ' Late-bound call; test_type_id arrives as the Integer id converted to text.
            pdo_data = pdo_obj.getBelmeMexTestScalarData("", asset_uuid, "64", belmemex_as_sect_id, test_type_id, min_test_date, max_test_date)

            If Not pdo_data Is Nothing Then
                If pdo_data.Tables.Contains("q_belmemex_test_scalar_data") Then

                    If pdo_data.Tables("q_belmemex_test_scalar_data").Rows.Count > 0 Then

                        return_speed_value = Convert.ToSingle(pdo_data.Tables("q_belmemex_test_scalar_data").Rows(0).Item("data_value").ToString)
                        v_return_value = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Return v_return_value
    End Function

    Private Shared Function GetTestDateTime(s As String, Optional TestTypeID As Integer = 0) As String
        Try
            If TestTypeID > 0 Then
                Dim d As DateTime = CType(s, DateTime)
                ' A bound is date, T, time, a hyphen and the type id padded to seven digits, so a
                ' time of 09:05:00 with id 12 ends in T09:05:00-0000012.
                Return d.ToString("yyyy-MM-dd") & "T" & d.ToString("HH:mm:ss") & "-" & Format(TestTypeID, "0000000")
            Else
                Return s.Substring(0, 19)
            End If
        Catch ex As Exception
            ' Any failure, such as an unparsable string or one shorter than 19 characters, gives
            ' an empty string.
            Return ""
        End Try
    End Function

End Class
