Namespace PDL
Partial Public Class clsDBEACQrys

    Public Function q_belmemex_eac_on_site(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_clause As String = ""
        Dim i As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then structure_only = True
                    Case Else
                        where_clause = where_clause & "eac_on_site." & sql_parameters(i, 0) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only Then
            query_str = "Select count(*) "
        Else
            query_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        query_str = query_str & " from eac_on_site "

        If structure_only Then
            query_str = query_str & " where 1 = 2"
        ElseIf where_clause <> "" Then
            query_str = query_str & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only Then
            q_belmemex_eac_on_site = _clsDBGlobs.GetCountOnly(sql_connection, query_str, False, 0)
        Else
            query_str = query_str & " order by eac_on_site.eac_UUID asc  "

            sql_command.CommandText = query_str
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_eac_on_site")
            q_belmemex_eac_on_site = return_dataset.Tables("q_belmemex_eac_on_site").Rows.Count
        End If

    End Function

    Public Function q_belmemex_eam_history(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_clause As String = ""
        Dim i As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then structure_only = True
                    Case Else
                        where_clause = where_clause & "eam_history." & sql_parameters(i, 0) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only Then
            query_str = "Select count(*) "
        Else
            query_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        query_str = query_str & " from eam_history "

        If structure_only Then
            query_str = query_str & " where 1 = 2"
        ElseIf where_clause <> "" Then
            query_str = query_str & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only Then
            q_belmemex_eam_history = _clsDBGlobs.GetCountOnly(sql_connection, query_str, False, 0)
        Else
            query_str = query_str & " order by eam_history.eam_UUID asc  "

            sql_command.CommandText = query_str
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_eam_history")
            q_belmemex_eam_history = return_dataset.Tables("q_belmemex_eam_history").Rows.Count
        End If

    End Function

    Public Function q_belmemex_eac_task_queue(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_clause As String = ""
        Dim i As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean = False
        Dim get_last_request As Boolean = False
        Dim get_top_result_str As String = ""
        Dim get_last_completed_time As Boolean = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then structure_only = True
                    Case "COMPLETED_ONLY"
                        If sql_parameters(i, 1) = 1 Then where_clause = where_clause & "eac_task_queue.completed='1' and "
                    Case "EXCLUDE_TASK_UUID_LIST"
                        Dim task_uuid_list As String() = sql_parameters(i, 1).ToString.Split(",")
                        Dim task_uuid_list_str As String = ""
                        For x = 0 To task_uuid_list.Length - 1
                            task_uuid_list_str = task_uuid_list_str & "'" & EscapeSqlLiteral(task_uuid_list(x)) & "',"
                        Next
                        where_clause = where_clause & "eac_task_queue.task_uuid not in (" & ClsUtil.removeLastComma(task_uuid_list_str) & ") and "
                    Case "INCLUDE_TASK_UUID_LIST"
                        Dim task_uuid_list As String() = sql_parameters(i, 1).ToString.Split(",")
                        Dim task_uuid_list_str As String = ""
                        For x = 0 To task_uuid_list.Length - 1
                            task_uuid_list_str = task_uuid_list_str & "'" & EscapeSqlLiteral(task_uuid_list(x)) & "',"
                        Next
                        where_clause = where_clause & "eac_task_queue.task_uuid in (" & ClsUtil.removeLastComma(task_uuid_list_str) & ") and "
                    Case "USER_EAC_SERIAL_ID"
                        where_clause = where_clause & "eac.user_serial='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "REQUEST_MINIMUM_DATE"
                        where_clause = where_clause & "eac_task_queue.gmt_request_time >='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "REQUEST_MAXIMUM_DATE"
                        where_clause = where_clause & "eac_task_queue.gmt_request_time <='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "REQUEST_GREATER_THAN_DATE"
                        where_clause = where_clause & "eac_task_queue.gmt_request_time >'" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "REQUEST_LESS_THAN_DATE"
                        where_clause = where_clause & "eac_task_queue.gmt_request_time <'" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "GET_TOP_RESULT"
                        Try
                            Dim dummy As Integer
                            If Integer.TryParse(sql_parameters(i, 1), dummy) Then
                                get_top_result_str = " Top " & sql_parameters(i, 1) & " "
                            End If
                        Catch ex As Exception
                            get_top_result_str = ""
                        End Try
                    Case "GET_FIRST_RESULT"
                        If sql_parameters(i, 1) = 1 Then
                            get_top_result_str = " Top 1 "
                        End If
                    Case "GET_LAST_REQUEST"
                        If sql_parameters(i, 1) = 1 Then
                            get_last_request = True
                            get_top_result_str = " Top 1 "
                        End If
                    Case "GET_LAST_COMPLETED_TIME"
                        If sql_parameters(i, 1) = 1 Then
                            get_last_completed_time = True
                        End If
                    Case "EAC_TASK_ONLY"
                        where_clause = where_clause & "eac_task_queue.eam_uuid is null and "
                    Case "GREATER_THAN_PRIORITY"
                        where_clause = where_clause & "eac_task_queue.priority >'" & sql_parameters(i, 1) & "' and "
                    Case "LESS_THAN_PRIORITY"
                        where_clause = where_clause & "eac_task_queue.priority <'" & sql_parameters(i, 1) & "' and "
                    Case "PENDING_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            where_clause = where_clause & "eac_task_queue.lc_IsPending in (1,2) and "
                        End If
                    Case "EAM_ACTION_TYPE"
                        where_clause = where_clause & "eac_task_queue.eam_action_type in (" & QuoteValueList(sql_parameters(i, 1)) & ") and "
                    Case Else
                        where_clause = where_clause & "eac_task_queue." & QuoteColumnName(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only Then
            query_str = "Select count(*) "
        Else
            query_str = "Select " & get_top_result_str & " " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        query_str = query_str & " from eac_task_queue left join eac on eac.UUID=eac_task_queue.eac_UUID left join ref_BelmeMex_test_type on ref_BelmeMex_test_type.test_type_id=eac_task_queue.test_type_id "

        If structure_only Then
            query_str = query_str & " where 1 = 2"
        ElseIf where_clause <> "" Then
            query_str = query_str & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only Then
            q_belmemex_eac_task_queue = _clsDBGlobs.GetCountOnly(sql_connection, query_str, False, 0)
        Else
            If get_last_request Then
                query_str = query_str & " order by gmt_request_time desc"
            ElseIf get_last_completed_time Then
                query_str = query_str & " order by gmt_completed_time desc"
            Else
                query_str = query_str & " order by gmt_request_time asc"
            End If

            sql_command.CommandText = query_str
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_eac_task_queue")
            q_belmemex_eac_task_queue = return_dataset.Tables("q_belmemex_eac_task_queue").Rows.Count
        End If

    End Function

    Public Function q_belmemex_eam_test_queue(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_clause As String = ""
        Dim i As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then structure_only = True
                    Case "COMPLETED_ONLY"
                        If sql_parameters(i, 1) = 1 Then where_clause = where_clause & "eam_test_queue.completed='1' and "
                    Case "SCHED_CONFIG_UUID"
                        Select Case sql_parameters(i, 1)
                            Case System.Guid.Empty.ToString
                                where_clause = where_clause & "(eam_test_queue.SCHED_CONFIG_UUID IS NOT NULL) and "
                            Case Else
                                where_clause = where_clause & "eam_test_queue.SCHED_CONFIG_UUID ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                        End Select
                    Case "INCLUDE_TASK_UUID_LIST"
                        Dim task_uuid_list As String() = sql_parameters(i, 1).ToString.Split(",")
                        Dim task_uuid_list_str As String = ""
                        For x = 0 To task_uuid_list.Length - 1
                            task_uuid_list_str = task_uuid_list_str & "'" & EscapeSqlLiteral(task_uuid_list(x)) & "'"
                            If x < task_uuid_list.Length - 1 Then task_uuid_list_str = task_uuid_list_str & ","
                        Next
                        where_clause = where_clause & "eam_test_queue.task_uuid in (" & task_uuid_list_str & ") and "
                    Case "MINIMUM_EVENT_DATE"
                        where_clause = where_clause & "eam_test_queue.event_test_date >='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "MAXIMUM_EVENT_DATE"
                        where_clause = where_clause & "eam_test_queue.event_test_date <='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "EAM_TEST_QUEUE_TYPE_LIST"
                        where_clause = where_clause & "eam_test_queue.eam_test_queue_type in (" & QuoteValueList(sql_parameters(i, 1)) & ") and "
                    Case Else
                        where_clause = where_clause & "eam_test_queue." & QuoteColumnName(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only Then
            query_str = "Select count(*) "
        Else
            query_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        query_str = query_str & " from eam_test_queue "

        If structure_only Then
            query_str = query_str & " where 1 = 2"
        ElseIf where_clause <> "" Then
            query_str = query_str & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only Then
            q_belmemex_eam_test_queue = _clsDBGlobs.GetCountOnly(sql_connection, query_str, False, 0)
        Else
            query_str = query_str & " order by eam_test_queue.task_UUID asc  "

            sql_command.CommandText = query_str
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_eam_test_queue")
            q_belmemex_eam_test_queue = return_dataset.Tables("q_belmemex_eam_test_queue").Rows.Count
        End If

    End Function

End Class
End Namespace
