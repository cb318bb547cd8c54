' Fetches data sets from SQL Server for the caller by the same sequence in every function:
' initializeConnection opens a connection, getQueryInfoFromXML loads the settings of one named
' query from the level-2 XML into qry_values, and a query helper object fills a DataSet from the
' connection, parameters and those values. Some functions first scan incoming_params for flags to
' choose which named query to load, and rebuild the parameters with changeParams. getEventMsg then
' adds agent names through addAgentNameToDataTable, and addEventCategoryObjectName fills display
' names in a similar way. Failures are handled in three ways: some functions rethrow with Source
' changed, some wrap the error in a new Exception, and getEventMsgUUIDList and getEventMsg return
' Nothing, while the two Subs put back a copy of the dataset they were given.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports belmemex.util
Namespace PDL
Partial Public Class clsPDSProcess


    ''' <summary>
    ''' incoming_params goes to the test helper unchanged, with the SQL Server database type. The
    ''' Boolean result of getQueryInfoFromXML is not checked, so the query runs with whatever
    ''' qry_values then holds.
    ''' </summary>
    Friend Function getBelmeMexTestEventWithMinimumInfoLessThanMaximumTestDate(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Try
            Dim max_row_count As Integer
            Dim added_where_condition As Boolean
            Dim cnv As SqlClient.SqlConnection = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_test_event_minimum_info", level_2_qry_xml, qry_values)
            _clsDBTest.q_belmemex_test_event(cnv, incoming_params, qry_values, BELMEMEX_DatabaseType.SQL_Server, ds)

            Return ds
        Catch ex As Exception
            ' Source is overwritten with this method's name before the rethrow, so callers see
            ' this method in Source and not the member where the error began.
            With ex
                .Source = "getBelmeMexTestEventWithMinimumInfoLessThanMaximumTestDate"
                Throw ex
            End With
        End Try
    End Function

    Private Function getEACScheduleOnEAMList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim ds As New DataSet
        Dim schedule_on_eam_ds As New DataSet
        Dim schedule_eam_data_value_ds As New DataSet
        Dim cnv As New SqlConnection
        Dim qry_values(,) As Object = Nothing
        Dim include_data_value As Boolean = True
        Try
            ' Column 0 of each incoming_params row holds a parameter name and column 1 its value.
            ' Only rows with a non-empty value are read, and names are matched case-insensitively
            ' after trailing spaces are trimmed.
            For i = 0 To UBound(incoming_params, 1)
                If incoming_params(i, 1) <> "" Then
                    If UCase(RTrim(incoming_params(i, 0))) = "INCLUDE_DATA_VALUE" Then
                        ' A string compared with 0 is converted to a number, so "0" and "0.0" both
                        ' match. A non-numeric value throws InvalidCastException, which reaches
                        ' the Catch below and is rethrown.
                        If incoming_params(i, 1) = 0 Then
                            include_data_value = False
                            Exit For
                        End If
                    End If
                End If
            Next

            ' The query helpers receive qry_params, built by changeParams from incoming_params and
            ' this list of names, and not the raw incoming_params.
            Dim new_params() As String = {"eac_uuid", "eam_uuid", "sched_config_uuid_list", "count_only"}
            Dim qry_params(,) As String = changeParams(incoming_params, new_params)
            cnv = initializeConnection(connection_string)
            ' INCLUDE_DATA_VALUE = 0 selects the variant of the schedule query without data
            ' values. If the flag is absent or has any other value, the full query is used.
            If include_data_value = True Then
                getQueryInfoFromXML("q_belmemex_eam_schedule", level_2_qry_xml, qry_values)
            Else
                getQueryInfoFromXML("q_belmemex_eam_schedule_no_data_value", level_2_qry_xml, qry_values)
            End If
            ' row_count takes the helper's result here and is overwritten by the second query when
            ' that query runs, so the caller sees the count of the last query run.
            row_count = _clsDBEACQrys.q_belmemex_eam_schedule(cnv, qry_params, qry_values, ds)
            'end getting Schedule
            If getQueryInfoFromXML("q_belmemex_eam_schedule_on_eam", level_2_qry_xml, qry_values) Then
                row_count = _clsDBEACQrys.q_belmemex_eam_schedule_on_eam(cnv, qry_params, qry_values, schedule_on_eam_ds)
            End If


            ' Both results are merged into a new DataSet named "Schedule on EAC". Tables that
            ' share a name are combined under DataSet.Merge rules and are not duplicated.
            schedule_eam_data_value_ds.DataSetName = "Schedule on EAC"
            schedule_eam_data_value_ds.Merge(ds)
            schedule_eam_data_value_ds.Merge(schedule_on_eam_ds)
            Return schedule_eam_data_value_ds
        Catch ex As Exception
            With ex
                .Source = "getEACScheduleOnEAMList"
                Throw ex
            End With
        End Try
    End Function
    ''' <summary>
    ''' incoming_params is an Object array passed straight to the agent helper. row_count is never
    ''' assigned, so it comes back as the caller passed it.
    ''' </summary>
    Public Function getBelmeMexAgentListMinimalInfo(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_belmemex_agent_minimal_list", level_2_qry_xml, qry_values)
            _clsDBAgent.q_belmemex_belmemex_agent(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            ' The original exception becomes InnerException, so its stack trace survives under the
            ' new message. Source is prefixed "PDS::" with the method name.
            Dim new_ex As New Exception("Error getting getBelmeMexAgentListMinimalInfo", ex)
            With new_ex
                .Source = "PDS::getBelmeMexAgentListMinimalInfo"
                Throw new_ex
            End With

        End Try
    End Function
    ''' <summary>
    ''' Uses the same named query as the include-data branch of getEACScheduleOnEAMList, but takes
    ''' incoming_params as given, with no flag scan or changeParams step.
    ''' </summary>
    Public Function getEAMScheduleOnSegmentWithDataValue(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_eam_schedule", level_2_qry_xml, qry_values)
            _clsDBEACQrys.q_belmemex_eam_schedule(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            Dim new_ex As New Exception("Error getting getEAMScheduleOnSegmentWithDataValue", ex)
            With new_ex
                .Source = "PDS::getEAMScheduleOnSegmentWithDataValue"
                Throw new_ex
            End With

        End Try
    End Function
    ''' <summary>
    ''' Uses the same helper as getEACTaskQueueTaskListWithMinimumFields. Only the XML query name
    ''' differs, so the columns returned depend on the XML entry.
    ''' </summary>
    Public Function getEACTaskQueueWithNoDataValue(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_eac_task_queue_no_data_value", level_2_qry_xml, qry_values)
            _clsDBEACQrys.q_belmemex_eac_task_queue(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            Dim new_ex As New Exception("Error getting getEACTaskQueueWithNoDataValue", ex)
            With new_ex
                .Source = "PDS::getEACTaskQueueWithNoDataValue"
                Throw new_ex
            End With

        End Try
    End Function
    ''' <summary>
    ''' The q_belmemex_eac_task_queue_task_list entry in the XML decides which fields come back,
    ''' because the helper call matches the no-data-value variant.
    ''' </summary>
    Public Function getEACTaskQueueTaskListWithMinimumFields(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_eac_task_queue_task_list", level_2_qry_xml, qry_values)
            _clsDBEACQrys.q_belmemex_eac_task_queue(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            Dim new_ex As New Exception("Error getting getEACTaskQueueTaskListWithMinimumFields", ex)
            With new_ex
                .Source = "PDS::getEACTaskQueueTaskListWithMinimumFields"
                Throw new_ex
            End With

        End Try
    End Function
    ''' <summary>
    ''' Loads the q_belmemex_eam_test_queue_list XML entry and runs it through the EAM test queue
    ''' helper, wrapping any failure like the functions above.
    ''' </summary>
    Public Function getEAMTestQueueTaskListWithMinimumFields(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_eam_test_queue_list", level_2_qry_xml, qry_values)
            _clsDBEACQrys.q_belmemex_eam_test_queue(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            Dim new_ex As New Exception("Error getting getEAMTestQueueTaskListWithMinimumFields", ex)
            With new_ex
                .Source = "PDS::getEAMTestQueueTaskListWithMinimumFields"
                Throw new_ex
            End With

        End Try
    End Function
    ''' <summary>
    ''' Errors are swallowed: any failure returns Nothing instead of throwing, so callers must test
    ''' for Nothing before using the result.
    ''' </summary>
    Protected Function getEventMsgUUIDList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_event_msg_list_uuid_list", level_2_qry_xml, qry_values)
            _clsDBMsgs.q_belmemex_event_msg_list(cnv, incoming_params, qry_values, ds)
        Catch ex As Exception
            ds = Nothing
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Chooses among three event-message queries from flags in incoming_params, runs the chosen one
    ''' on renamed parameters, and then adds agent names to the rows. Any failure returns Nothing.
    ''' </summary>
    Protected Function getEventMsg(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Dim include_data_value As Boolean = True
        Dim return_uuid_only As Boolean = False
        Try
            'if include_data = 0 then set flag to exclude data returned
            For i = 0 To UBound(incoming_params, 1)
                If incoming_params(i, 1) <> "" Then
                    If UCase(RTrim(incoming_params(i, 0))) = "INCLUDE_DATA" Then
                        If incoming_params(i, 1) = 0 Then
                            include_data_value = False
                            Continue For
                        End If
                    End If
                    If UCase(RTrim(incoming_params(i, 0))) = "RETURN_UUID_ONLY" Then
                        If incoming_params(i, 1) = 1 Then
                            return_uuid_only = True
                            Exit For
                        End If
                    End If
                End If
            Next
            ' changeParams receives this list of names, and the query gets qry_params and not
            ' incoming_params.
            Dim new_params() As String = {"UUID", "eac_uuid", "uuid_list", "site_UUID", "asset_UUID", "segment_uuid", "eam_uuid", "event_type_UUID", "event_object_id", "event_message_type_id", "min_gmt_created", "max_gmt_created", "lc_ispending", "max_return_results", "structure_only", "count_only"}
            Dim qry_params(,) As String = changeParams(incoming_params, new_params)
            cnv = initializeConnection(connection_string)
            'Modify SQL query based on value of 'include_data_value' check
            If return_uuid_only Then
                getQueryInfoFromXML("q_belmemex_event_msg_list_uuid_list", level_2_qry_xml, qry_values)
            Else
                If include_data_value = True Then
                    getQueryInfoFromXML("q_belmemex_event_msg_list", level_2_qry_xml, qry_values)
                Else
                    getQueryInfoFromXML("q_belmemex_event_msg_list_no_data", level_2_qry_xml, qry_values)
                End If
            End If
            _clsDBMsgs.q_belmemex_event_msg_list(cnv, qry_params, qry_values, ds)
            ' Adds the category_object_name column so that Tables(0) always has it, even though
            ' nothing in this method fills it. If the helper produced no table, Tables(0) throws
            ' and the method returns Nothing.
            If Not ds.Tables(0).Columns.Contains("category_object_name") Then ds.Tables(0).Columns.Add("category_object_name")
            If ds.Tables(0).Rows.Count > 0 Then
                ' Agent names are added only when rows exist. The helper looks up the table by the
                ' name "q_belmemex_event_msg_list". If no table has that name, its own Catch
                ' restores the copy and the rows come back without agent_name.
                addAgentNameToDataTable(connection_string, ds, "q_belmemex_event_msg_list", "agent_uuid")
            End If
        Catch ex As Exception
            ds = Nothing
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Adds an agent_name column to the named table and fills it from the alias of the agent whose
    ''' agent_uuid matches the value in agent_id_col_name. incoming_dataset is ByRef so that the
    ''' Catch can replace the caller's reference.
    ''' </summary>
    Private Sub addAgentNameToDataTable(ByVal connection_string As String, ByRef incoming_dataset As DataSet, table_name As String, agent_id_col_name As String)
        Dim original_dataset As New DataSet
        Dim agent_ds As New DataSet 'data on agents
        Dim qry_values(,) As Object 'placeholder for lookup values when calling functions in clsDBQrys
        Dim cnv As New SqlConnection
        Dim agent_rows() As DataRow
        Try
            cnv = initializeConnection(connection_string)
            ' The copy is taken before the column is added or any row is changed, so an error
            ' partway through discards every change, including names already filled in.
            original_dataset = incoming_dataset.Copy

            ' Loads the full agent list with no filter, so each row of the table is matched in
            ' memory against the same agent_ds.
            _clsDBAgent.q_belmemex_db_agent_list(cnv, agent_ds)
            If Not incoming_dataset.Tables(table_name).Columns.Contains("agent_name") Then incoming_dataset.Tables(table_name).Columns.Add("agent_name")
            If agent_ds.Tables(0).Rows.Count > 0 And incoming_dataset.Tables(table_name).Rows.Count > 0 Then
                For Each test_row As DataRow In incoming_dataset.Tables(table_name).Rows
                    ' The filter matches the row's id as a quoted string, and the alias of the
                    ' first match is used. Rows with no match keep agent_name as DBNull.
                    agent_rows = agent_ds.Tables(0).Select("agent_uuid='" & test_row.Item(agent_id_col_name).ToString & "'")
                    If agent_rows.Length > 0 Then
                        test_row.Item("agent_name") = agent_rows(0).Item("alias").ToString
                    End If
                Next
            End If
        Catch ex As Exception
            ' Hands the caller the unmodified copy instead of a partly filled dataset. No error is
            ' raised.
            incoming_dataset = original_dataset
        End Try
    End Sub
    ''' <summary>
    ''' For rows of Tables(0) whose event_category_type_id equals the given id, fetches the rows of
    ''' table_name whose column_id_name is in those rows' event_object_id values, then copies
    ''' column_display_name into category_object_name. The dataset is restored on error, as in
    ''' addAgentNameToDataTable.
    ''' </summary>
    Private Sub addEventCategoryObjectName(ByVal connection_string As String, ByRef incoming_dataset As DataSet, ByVal event_category_type_id As Integer, ByVal table_name As String, column_id_name As String, column_display_name As String)
        Dim original_dataset As New DataSet
        Dim event_category_name_ds As DataSet
        Dim event_category_name_rows() As DataRow
        Dim qry_values(,) As Object 'placeholder for lookup values when calling functions in clsDBQrys
        Dim cnv As New SqlConnection
        Dim uuid_list As String = ""
        Dim row_count As Integer
        Try
            cnv = initializeConnection(connection_string)
            original_dataset = incoming_dataset.Copy
            If Not incoming_dataset.Tables(0).Columns.Contains("category_object_name") Then incoming_dataset.Tables(0).Columns.Add("category_object_name")
            ' The type id is quoted in the filter expression, so it is compared as text with the
            ' column's values.
            event_category_name_rows = incoming_dataset.Tables(0).Select("event_category_type_id ='" & event_category_type_id & "'")
            If event_category_name_rows.Length > 0 Then
                event_category_name_ds = New DataSet
                ' Builds a WHERE ... IN clause of distinct ids, with single quotes doubled. Ids A,
                ' B, A give "'A'," then "'A','B',". The final A is a duplicate in the last
                ' position, so the trailing comma is removed, giving "where id in ('A','B')".
                uuid_list = "where " & column_id_name & " in ("
                For ctr As Integer = 0 To event_category_name_rows.Length - 1
                    Dim object_id As String = event_category_name_rows(ctr).Item("event_object_id").ToString.Replace("'", "''")
                    ' The duplicate test searches the whole clause for the quoted id, so only an
                    ' exact quoted match counts as already present.
                    If Not uuid_list.Contains("'" & object_id & "'") Then
                        uuid_list &= "'" & object_id & "'"
                        If ctr < event_category_name_rows.Length - 1 Then
                            uuid_list &= ","
                        End If
                    Else
                        'MakeSureTheresNoLastComma
                        If ctr = event_category_name_rows.Length - 1 AndAlso uuid_list.EndsWith(",") Then uuid_list = uuid_list.Remove(uuid_list.Length - 1, 1)
                    End If
                Next
                uuid_list &= ")"
                ' The clause goes to GetTableData as text. row_count is local here and is not
                ' returned to any caller.
                _clsDBGlobals.GetTableData(cnv, table_name, event_category_name_ds, row_count, uuid_list)
                If event_category_name_ds.Tables(0).Rows.Count > 0 Then
                    Dim eac_name_rows() As DataRow
                    For ctr As Integer = 0 To event_category_name_rows.Length - 1
                        ' The lookup uses the unescaped id. Each matching row gets the display
                        ' value of the first lookup row found, and rows with no match keep an
                        ' empty category_object_name.
                        eac_name_rows = event_category_name_ds.Tables(0).Select(column_id_name & "='" & event_category_name_rows(ctr).Item("event_object_id").ToString & "'")
                        If eac_name_rows.Length > 0 Then
                            event_category_name_rows(ctr).Item("category_object_name") = eac_name_rows(0).Item(column_display_name)
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            ' Any failure, including a missing column or table, returns the copy taken before
            ' category_object_name was added.
            incoming_dataset = original_dataset
        End Try
    End Sub
    ''' <summary>
    ''' Loads the XML entry q_belmemex_time_series_data_table and runs it through the time series
    ''' helper with incoming_params unchanged.
    ''' </summary>
    Public Function getTimeSeriesDataTable(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        'note: currently no logic should be included in this procdure.
        'logic should be placed in the caller procedure and simply passed into this for processing.
        Dim ds As New DataSet
        Dim qry_values(,) As Object = Nothing
        Dim cnv As New SqlConnection
        Try
            cnv = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_time_series_data_table", level_2_qry_xml, qry_values)
            _clsDBTimeSeriesQrys.q_belmemex_time_series_data(cnv, incoming_params, qry_values, ds)
            Return ds
        Catch ex As Exception
            ' Message and Source use "getTimeSeriesData" and not this method's full name, so logs
            ' for this method should be searched by that text.
            Dim new_ex As New Exception("Error getting getTimeSeriesData", ex)
            With new_ex
                .Source = "PDS::getTimeSeriesData"
                Throw new_ex
            End With

        End Try
    End Function
End Class
End Namespace
