Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    Private Function advancedSearchTestQuery(ByVal sql_connection As SqlConnection, ByVal meas_event_num_data_dataset As DataSet, _
    ByVal test_type_id_filter As String, _
    ByVal use_gmt_filter As Boolean, _
    ByVal gmt_filter As String, _
    ByVal date_search_type As Integer, ByVal match_all_criteria As Boolean, ByVal generate_dataset As Boolean, ByVal asset_np_query As String) As DataSet

        Dim ds As DataSet = Nothing

        Dim sql_query_pivot_table_test_event As String = ""

        If generate_dataset Then

            ds = New DataSet

            Dim sql_query As String
            'the extra select parameters of each query
            Dim sql_select_test_event As String = ""
            'the test event and timestamps parameters of each query
            Dim criteria_test_event As String = ""
            'the measurement parameters of the query
            Dim criteria_meas_event As String = ""


            'OR/AND for measurements
            Dim operator_or As String = " or "
            If match_all_criteria Then
                operator_or = " and "
            End If


            If test_type_id_filter > 0 Then

                criteria_test_event = criteria_test_event & " BelmeMex_test_event.test_type_id=@test_type_id "

            End If

            If meas_event_num_data_dataset Is Nothing Then


                sql_select_test_event = "Select distinct BelmeMex_test_event.asset_UUID " _
                & "FROM BelmeMex_test_event left join asset_on_segment on asset_on_segment.asset_UUID = BelmeMex_test_event.asset_UUID left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " _
                & "left join asset on BelmeMex_test_event.asset_uuid=asset.uuid left join ref_BelmeMex_asset_type on asset.as_type_code = ref_BelmeMex_asset_type.as_type_code and asset.as_db_site = ref_BelmeMex_asset_type.as_db_site and asset.as_db_id = ref_BelmeMex_asset_type.as_db_id "


                If use_gmt_filter Then

                    Select Case date_search_type

                        Case 0

                            criteria_test_event = " where BelmeMex_test_event.asset_UUID in (" & asset_np_query & ")" & If(criteria_test_event = "", "", " and " & criteria_test_event)

                        Case 1

                            criteria_test_event = " where asset.uuid not in ( " & _
                            "  select distinct BelmeMex_test_event.asset_UUID " & _
                            "   from BelmeMex_test_event " & _
                            "   where gmt_event > @gmt_filter and BelmeMex_test_event.asset_UUID in (" & asset_np_query & ")" & _
                            "   ) " & If(criteria_test_event = "", "", " and " & criteria_test_event)

                        Case 2

                            criteria_test_event = " where  BelmeMex_test_event.gmt_event > @gmt_filter and BelmeMex_test_event.asset_UUID in (" & asset_np_query & ")" & If(criteria_test_event = "", "", " and " & criteria_test_event)

                    End Select
                Else

                    criteria_test_event = " where BelmeMex_test_event.asset_UUID in (" & asset_np_query & ")" & If(criteria_test_event = "", "", " and " & criteria_test_event)


                End If

                sql_query = sql_select_test_event + criteria_test_event

            Else

                Dim meas_event_num_data_sql_test_event As String = " where BelmeMex_test_event.asset_UUID in ( " & asset_np_query & ") and " & criteria_test_event

                meas_event_num_data_sql_test_event = ClsUtil.removeLastAndORInString(meas_event_num_data_sql_test_event)

                sql_select_test_event = "select distinct P.asset_UUID from ( Select distinct BelmeMex_test_event.asset_UUID , data_value,ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id " _
                & "FROM BelmeMex_test_event " _
                & "INNER JOIN meas_event ON BelmeMex_test_event.gmt_event = meas_event.gmt_event " _
                & "left join mevent_num_data ON meas_event.meas_loc_UUID = mevent_num_data.meas_loc_UUID and meas_event.gmt_event=mevent_num_data.gmt_event " _
                & "left join asset_on_segment on asset_on_segment.asset_UUID = BelmeMex_test_event.asset_UUID left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " _
                & "INNER JOIN meas_location ON BelmeMex_test_event.asset_UUID = meas_location.asset_UUID AND meas_event.meas_loc_UUID = meas_location.UUID " _
                & "INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id " _
                & "INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id "


                Select Case test_type_id_filter
                    Case "9", "1"

                        meas_event_num_data_sql_test_event = meas_event_num_data_sql_test_event & " and (mevent_num_data.lc_status=0 or mevent_num_data.lc_status is null) "

                    Case Else

                        meas_event_num_data_sql_test_event = meas_event_num_data_sql_test_event & " and mevent_num_data.lc_status='0' "

                End Select

                If use_gmt_filter Then

                    Select Case date_search_type

                        Case 1   'Data acquired since a specified date

                            meas_event_num_data_sql_test_event = meas_event_num_data_sql_test_event & " and BelmeMex_test_event.asset_UUID not in ( " & _
                                 "  select distinct BelmeMex_test_event.asset_UUID " & _
                                  "   from BelmeMex_test_event " & _
                                   "   where gmt_event > @gmt_filter and BelmeMex_test_event.asset_UUID in (" & asset_np_query & ")" & _
                                    "   ) "

                        Case 2   'Data acquired on specified date

                            meas_event_num_data_sql_test_event = meas_event_num_data_sql_test_event & " and BelmeMex_test_event.gmt_event > @gmt_filter "

                    End Select

                End If

                sql_query_pivot_table_test_event = sql_select_test_event _
                & meas_event_num_data_sql_test_event _
                & ") as Z PIVOT ( max (data_value) for belmemex_mloc_type_id in " & _
                "([81],[79],[149],[150],[78],[147],[148],[86],[157],[158]," & _
                "[80],[151],[152],[85],[153],[154],[87],[155],[156],[82],[19]," & _
                "[16],[121],[122],[18],[125],[126],[17],[123],[124],[59],[27]," & _
                "[15],[4],[3],[56],[24],[30],[129],[130]) ) as P "

                If meas_event_num_data_dataset.Tables(0).Rows.Count > 0 Then

                    criteria_meas_event = criteria_meas_event & " where ("

                    For i As Integer = 0 To meas_event_num_data_dataset.Tables(0).Rows.Count - 1

                        Dim criteria As String = SafeNumCriteria(meas_event_num_data_dataset.Tables(0).Rows(i).Item(2), meas_event_num_data_dataset.Tables(0).Rows(i).Item(1))
                        Select Case meas_event_num_data_dataset.Tables(0).Rows(i).Item(0).ToString

                            Case "79"
                                criteria_meas_event = criteria_meas_event & " ([79] " & criteria & " or " & _
                                  "[149] " & criteria & " or " & _
                                  "[150] " & criteria & ") "

                            Case "78"
                                criteria_meas_event = criteria_meas_event & " ([78] " & criteria & " or " & _
                                  "[147] " & criteria & " or " & _
                                  "[148] " & criteria & ") "

                            Case "86"
                                criteria_meas_event = criteria_meas_event & " ([86] " & criteria & " or " & _
                                  "[157] " & criteria & " or " & _
                                  "[158] " & criteria & ") "

                            Case "80"
                                criteria_meas_event = criteria_meas_event & " ([80] " & criteria & " or " & _
                                  "[151] " & criteria & " or " & _
                                  "[152] " & criteria & ") "

                            Case "85"
                                criteria_meas_event = criteria_meas_event & " ([85] " & criteria & " or " & _
                                  "[153] " & criteria & " or " & _
                                  "[154] " & criteria & ") "

                            Case "87"
                                criteria_meas_event = criteria_meas_event & " ([87] " & criteria & " or " & _
                                  "[155] " & criteria & " or " & _
                                  "[156] " & criteria & ") "

                            Case "16"
                                criteria_meas_event = criteria_meas_event & " ([16] " & criteria & " or " & _
                                  "[121] " & criteria & " or " & _
                                  "[122] " & criteria & ") "

                            Case "18"
                                criteria_meas_event = criteria_meas_event & " ([18] " & criteria & " or " & _
                                  "[125] " & criteria & " or " & _
                                  "[126] " & criteria & ") "

                            Case "17"
                                criteria_meas_event = criteria_meas_event & " ([17] " & criteria & " or " & _
                                  "[123] " & criteria & " or " & _
                                  "[124] " & criteria & ") "

                            Case "30"
                                criteria_meas_event = criteria_meas_event & " ([30] " & criteria & " or " & _
                                  "[129] " & criteria & " or " & _
                                  "[130] " & criteria & ") "

                            Case Else 'search for the num_param by name

                                criteria_meas_event = criteria_meas_event & " ([" & Convert.ToString(meas_event_num_data_dataset.Tables(0).Rows(i).Item(0)).Replace("]", "]]") & "] " & criteria & ") "

                        End Select

                        If i < meas_event_num_data_dataset.Tables(0).Rows.Count - 1 Then
                            criteria_meas_event = criteria_meas_event & operator_or

                        End If

                    Next

                    criteria_meas_event = criteria_meas_event & " )"

                End If

                sql_query = sql_query_pivot_table_test_event + criteria_meas_event

            End If

            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter

            sql_command.CommandText = sql_query
            sql_command.Parameters.AddWithValue("@test_type_id", If(test_type_id_filter, ""))
            sql_command.Parameters.AddWithValue("@gmt_filter", If(gmt_filter, ""))

            sql_command.Connection = sql_connection

            sql_data_adapter.SelectCommand = sql_command
            sql_command.CommandTimeout = 100000

            sql_data_adapter.Fill(ds, 0, 0, "test_results")

        End If

        advancedSearchTestQuery = ds

    End Function

    Private Sub OnInfoMessage(ByVal sender As Object, ByVal args As System.Data.SqlClient.SqlInfoMessageEventArgs)

        Dim info_message As String = ""

        For Each error1 As SqlError In args.Errors

            info_message = info_message & error1.Message & Environment.NewLine

        Next

        Diagnostics.Debug.Print(info_message)

    End Sub


End Class
End Namespace
