' Builds and runs SQL Server SELECT queries for test measurement locations, raw measurement data
' and test events. Each query method fills a named table in the caller's DataSet and returns that
' table's row count. Every method walks the same two-column parameter array, where column 0 holds
' a key and column 1 its value, and skips entries whose value is empty. A few keys act as flags,
' and the rest become where-clause conditions that each end in "and". Caller column names pass
' through QuoteColumnName before reaching the SQL. Values are bound as @p parameters, except in
' q_belmemex_test_event, which writes them in as quoted literals.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Namespace PDL
    Partial Public Class clsDBTestQrys

        ''' <summary>
        ''' Wraps a column name in square brackets and doubles any ] inside it, so the name cannot
        ''' close the bracket early; for example a]b becomes [a]]b]. Appending an empty string turns
        ''' Nothing into an empty name, and outer spaces are trimmed first.
        ''' </summary>
        Private Shared Function QuoteColumnName(ByVal column_name As Object) As String
            Return "[" & Replace(Trim(column_name & ""), "]", "]]") & "]"
        End Function
        ''' <summary>
        ''' Reads ref_belmemex_meas_loc joined to ref_belmemex_test_mloc on belmemex_mloc_id into
        ''' table q_belmemex_test_data_info and returns that table's row count. TEST_TYPE_ID filters
        ''' the test table, and any other unrecognised key filters the measurement-location table.
        ''' </summary>
        Public Function q_belmemex_test_data_info(ByVal sql_connection As SqlConnection,
                                       ByVal sql_parameters(,) As Object,
                                       ByVal return_columns(,) As Object,
                                       ByVal database_type As BELMEMEX_DatabaseType,
                            Optional ByVal return_dataset As DataSet = Nothing) As Integer

            Dim count_only As Boolean
            Dim return_all_data As Boolean
            Dim top_count As Integer
            Dim sql_text As String
            Dim where_clause As String = ""
            Dim i As Integer

            Dim sql_command As New System.Data.SqlClient.SqlCommand
            Dim sql_adapter As New System.Data.SqlClient.SqlDataAdapter

            For i = 0 To UBound(sql_parameters)
                ' Under late binding Nothing compares equal to an empty string, so missing and
                ' empty values both skip the entry, flag keys included.
                If sql_parameters(i, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(i, 0)))
                        Case "COUNT_ONLY"
                            ' The comparison is numeric under late binding, so 1 or "1" sets the
                            ' flag and any other number leaves it off.
                            If sql_parameters(i, 1) = 1 Then
                                count_only = True
                            End If
                        Case "LAST_N_DATA"
                            ' Becomes maxRecords for Fill below; without this key top_count stays
                            ' 0, which Fill treats as no limit.
                            top_count = sql_parameters(i, 1)
                            return_all_data = True
                        Case "TEST_TYPE_ID"
                            ' The placeholder takes the array index, so names stay distinct even
                            ' when earlier entries were skipped; for example index 2 binds to @p2.
                            where_clause &= "ref_belmemex_test_mloc." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                        Case Else
                            where_clause &= "ref_belmemex_meas_loc." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    End Select
                End If
            Next

            sql_text = "select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from " &
                 "ref_belmemex_meas_loc inner join ref_belmemex_test_mloc on ref_belmemex_meas_loc.belmemex_mloc_id = " &
                 "ref_belmemex_test_mloc.belmemex_mloc_id "

            If where_clause <> "" Then
                ' Every condition was appended with a closing "and", so the last connector has to
                ' come off before the text is used.
                where_clause = ClsUtil.removeLastAndORInString(where_clause)
                ' The count(*) form is built only when at least one filter exists; with no filters
                ' the plain unordered select runs even if COUNT_ONLY was given.
                If Not count_only Or return_all_data Then   '1/22/2011 Fix to get count of chart data not just last alarm.
                    sql_text = sql_text & " where " & where_clause & " order by ordering_seq"
                Else
                    ' A count query fills a single row, so the returned row count is 1 and the
                    ' count itself is in that row's first column.
                    sql_text = "Select count(*) from ref_belmemex_meas_loc inner join ref_belmemex_test_mloc on ref_belmemex_meas_loc.belmemex_mloc_id = " &
                        "ref_belmemex_test_mloc.belmemex_mloc_id where " & where_clause
                End If
            End If

            sql_command.CommandText = sql_text
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            ' Reads from record 0 up to top_count rows in ordering_seq order; for example
            ' LAST_N_DATA 5 keeps the first five rows, while 0 keeps all of them.
            sql_adapter.Fill(return_dataset, 0, top_count, "q_belmemex_test_data_info")

            ' Fill appends to an existing table of this name, so rows already in it are counted
            ' too.
            Return return_dataset.Tables("q_belmemex_test_data_info").Rows.Count

        End Function
        ''' <summary>
        ''' Reads test measurement locations, with their engineering-unit and reference-unit rows,
        ''' into table q_belmemex_test_data_tmp and returns that table's row count. The two location
        ''' tables are matched on both section id and location id.
        ''' </summary>
        Public Function q_belmemex_test_data_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sql_text As String
            Dim where_clause As String = ""
            Dim i As Integer
            Dim count_only As Boolean

            Dim sql_command As New System.Data.SqlClient.SqlCommand
            Dim sql_adapter As New System.Data.SqlClient.SqlDataAdapter

            For i = 0 To UBound(sql_parameters)
                If sql_parameters(i, 1) <> "" Then

                    If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If

                    Else
                        ' Position, not name, picks the table here. Entries 0 to 2 filter
                        ' ref_belmemex_test_mloc, so callers must put those keys first.
                        If i = 0 Or i = 1 Or i = 2 Then
                            ' The index counts every array row, including empty and COUNT_ONLY
                            ' rows. A COUNT_ONLY entry in slot 0 therefore takes up one of the
                            ' three test-table slots.
                            where_clause = where_clause & "ref_belmemex_test_mloc." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                        Else
                            where_clause = where_clause & "meas_location." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                        End If
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    End If
                End If

            Next

            ' All of these are inner joins, so a location with no matching engineering or
            ' reference unit type is dropped from the result.
            sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_test_mloc INNER JOIN " &
                "ref_belmemex_meas_loc ON ref_belmemex_test_mloc.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id AND " &
                "ref_belmemex_test_mloc.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id INNER JOIN " &
                "eng_unit_type ON ref_belmemex_meas_loc.eu_type_code =eng_unit_type.eu_type_code AND " &
                "ref_belmemex_meas_loc.eu_db_id = eng_unit_type.eu_db_id AND ref_belmemex_meas_loc.eu_db_site = eng_unit_type.eu_db_site INNER JOIN " &
                "ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code "

            If where_clause <> "" Then
                where_clause = ClsUtil.removeLastAndORInString(where_clause)
                ' Rows come back in test ordering_seq order, but only when at least one filter was
                ' given.
                sql_text = sql_text & " where " & where_clause & " order by ref_belmemex_test_mloc.ordering_seq"
            End If

            sql_command.CommandText = sql_text
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_test_data_tmp")

            Return return_dataset.Tables("q_belmemex_test_data_tmp").Rows.Count

        End Function

        ''' <summary>
        ''' Reads raw measurement values for test events into table q_belmemex_test_raw_data, or
        ''' counts them when COUNT_ONLY is 1, and returns that table's row count. Each known key
        ''' goes to the table that owns its column, and any other key filters BelmeMex_sp_raw_data.
        ''' </summary>
        Public Function q_belmemex_test_raw_data(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sql_text As String
            Dim where_clause As String = ""
            Dim i As Integer
            Dim count_only As Boolean
            Dim str_tmp As String

            Dim sql_command As New System.Data.SqlClient.SqlCommand
            Dim sql_adapter As New System.Data.SqlClient.SqlDataAdapter

            'Copying and adapting code from q_belmemex_test_data_raw. Generalized code 8/20/2019
            For i = 0 To UBound(sql_parameters)
                If sql_parameters(i, 1) <> "" Then

                    str_tmp = UCase(RTrim(sql_parameters(i, 0)))

                    Select Case str_tmp
                        Case "COUNT_ONLY"
                            If sql_parameters(i, 1) = 1 Then
                                count_only = True
                            End If
                        Case "BELMEMEX_AS_SECT_ID"
                            ' The section id is matched against meas_location's lc_ column, whose
                            ' name differs from the key, so this key cannot use the generic
                            ' mapping.
                            where_clause &= "meas_location.lc_belmemex_as_sect_id = @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                        Case "ASSET_ORG_SITE", "ASSET_ID", "TEST_TYPE_ID", "ASSET_UUID"
                            where_clause &= "belmemex_test_event." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                        Case "MIN_GMT_EVENT"
                            ' MIN_GMT_EVENT and MAX_GMT_EVENT are both inclusive, so giving both
                            ' the same time selects only raw data at exactly that event time.
                            where_clause &= "BelmeMex_sp_raw_data.gmt_event >= @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                        Case "MAX_GMT_EVENT"
                            where_clause &= "BelmeMex_sp_raw_data.gmt_event <= @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                        Case "BELMEMEX_MLOC_TYPE_ID"
                            where_clause &= "ref_belmemex_meas_loc." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                        Case Else
                            where_clause &= "BelmeMex_sp_raw_data." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    End Select
                End If

            Next

            If Not count_only Then
                ' Count mode swaps only the column list and keeps every join and filter below, so
                ' the count matches the rows a normal call returns.
                sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            Else
                sql_text = "SELECT count(*) "
            End If

            ' Raw data is tied to an event by gmt_event, measurement site and location UUID. The
            ' unit tables are left joins, so values without unit data still appear. The inner join
            ' to ref_belmemex_test_mloc keeps only locations set up for the event's test type.
            sql_text = sql_text & " FROM BelmeMex_test_event INNER JOIN " &
                "meas_location ON BelmeMex_test_event.asset_UUID = meas_location.asset_UUID " &
                "INNER JOIN ref_belmemex_meas_loc on meas_location.lc_belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id and meas_location.lc_belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id INNER JOIN " &
                " BelmeMex_sp_raw_data ON BelmeMex_test_event.gmt_event = BelmeMex_sp_raw_data.gmt_event AND " &
                "meas_location.meas_loc_site = BelmeMex_sp_raw_data.meas_loc_site AND " &
                "meas_location.UUID = BelmeMex_sp_raw_data.meas_loc_UUID LEFT JOIN " &
                "eng_unit_type ON BelmeMex_sp_raw_data.eu_db_id = eng_unit_type.eu_db_id AND " &
                "BelmeMex_sp_raw_data.eu_db_site = eng_unit_type.eu_db_site AND " &
                "BelmeMex_sp_raw_data.eu_type_code = eng_unit_type.eu_type_code LEFT JOIN " &
                "eng_unit_enum ON eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND " &
                "eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code LEFT JOIN " &
                "ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code INNER JOIN " &
                "ref_belmemex_test_mloc ON ref_belmemex_meas_loc.belmemex_mloc_id = ref_belmemex_test_mloc.belmemex_mloc_id AND " &
                "ref_belmemex_meas_loc.belmemex_as_sect_id = ref_belmemex_test_mloc.belmemex_as_sect_id AND BelmeMex_test_event.test_type_id = ref_belmemex_test_mloc.test_type_id " &
                " INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id  "

            If where_clause <> "" Then
                ' The fixed status condition completes the trailing "and" left by the loop, so no
                ' trimming is needed. With no filters at all, neither this condition nor the
                ' ordering is added.
                sql_text = sql_text & " where " & where_clause & " BelmeMex_sp_raw_data.rstat_type_code = 1"
                ' ORDER BY is left off for count(*), where ordering on ungrouped columns would not
                ' be valid SQL.
                If Not count_only Then sql_text = sql_text & " order by BelmeMex_sp_raw_data.gmt_event, BelmeMex_sp_raw_data.ordering_seq"
            End If

            sql_command.CommandText = sql_text
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command


            sql_adapter.Fill(return_dataset, "q_belmemex_test_raw_data")

            ' In count mode the table holds one row with the count in its first column, so the
            ' value returned there is 1.
            Return return_dataset.Tables("q_belmemex_test_raw_data").Rows.Count

        End Function

        ''' <summary>
        ''' Reads test events joined to their tech class into table q_belmemex_test_event, newest
        ''' first, or returns a count through _clsDBGlobs.GetCountOnly. Filter values are escaped by
        ''' doubling single quotes, so ab'c becomes 'ab''c'.
        ''' </summary>
        Public Function q_belmemex_test_event(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim count_only As Boolean
            Dim return_all_data As Boolean
            Dim top_count As Integer
            Dim sql_text As String
            Dim where_clause As String = ""
            Dim i As Integer
            Dim structure_only As Boolean = False

            Dim sql_command As New System.Data.SqlClient.SqlCommand
            Dim sql_adapter As New System.Data.SqlClient.SqlDataAdapter

            For i = 0 To UBound(sql_parameters)
                If sql_parameters(i, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(i, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(i, 1) = 1 Then
                                count_only = True
                            End If
                        Case "STRUCTURE_ONLY"
                            If sql_parameters(i, 1) = 1 Then
                                structure_only = True
                            End If

                        Case "MIN_GMT_ALARM"
                            ' The time arrives as a quoted string, and SQL Server converts it for
                            ' the comparison with gmt_event.
                            where_clause = where_clause & "BelmeMex_test_event.gmt_event >= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
                        Case "MAX_GMT_ALARM"
                            where_clause = where_clause & "BelmeMex_test_event.gmt_event <= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
                        Case "NOT_IN_EAC_TASK_QUEUE"
                            ' Excludes events referenced by any eac_task_queue row. The is not
                            ' null test matters because NOT IN over a list that contains NULL
                            ' matches no rows.
                            If sql_parameters(i, 1) = 1 Then where_clause = where_clause & "BelmeMex_test_event.UUID not in (select test_event_uuid as UUID from eac_task_queue where test_event_uuid is not null) and "
                        Case "LAST_N_DATA"
                            return_all_data = True
                            ' Sets maxRecords for Fill; with the descending gmt_event order, a
                            ' value of 10 returns the ten most recent events.
                            top_count = sql_parameters(i, 1)
                        Case "GET_ON_DEMAND_TEST_ONLY"
                            If sql_parameters(i, 1) = 1 Then where_clause = where_clause & "BelmeMex_test_event.lc_test_status = '0' and "
                        Case "NON_EAC_TESTS"
                            ' A value of 1 keeps events whose measurement_source is not 3; any
                            ' other non-empty value keeps only source 3.
                            If sql_parameters(i, 1) = 1 Then
                                where_clause = where_clause & "BelmeMex_test_event.measurement_source != 3 and "
                            Else
                                where_clause = where_clause & "BelmeMex_test_event.measurement_source = 3 and "
                            End If
                        Case "SOURCE_FILTER"    '0 = all , 2 = non-EAC, 1 = EAC_ONLY
                            ' Values other than "1" and "2" add no condition, so they behave the
                            ' same as "0".
                            Select Case sql_parameters(i, 1)
                                Case "0"
                                Case "1"
                                    where_clause = where_clause & "BelmeMex_test_event.measurement_source = 3 and "
                                Case "2"
                                    where_clause = where_clause & "BelmeMex_test_event.measurement_source != 3 and "

                            End Select


                        Case Else
                            ' Unrecognised keys become equality tests on BelmeMex_test_event, with
                            ' the value compared as a string literal.
                            where_clause = where_clause & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(i, 0)) & " = '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
                    End Select
                End If
            Next

            If structure_only Then
                ' The always-false condition returns no rows, but Fill still gives the DataSet the
                ' table's full column schema; filters and return_columns are ignored.
                sql_text = "Select * from BelmeMex_test_event where 1=2"
            Else
                'changed below from gmt_alarm to gmt_event 12/17/2020
                sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                " FROM BelmeMex_test_event INNER JOIN ref_belmemex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id"

                If where_clause <> "" Then
                    where_clause = ClsUtil.removeLastAndORInString(where_clause)
                    ' In count mode, LAST_N_DATA keeps the full ordered select instead of
                    ' switching to count(*).
                    If Not count_only Or return_all_data Then   '1/22/2011 Fix to get count of chart data not just last alarm.
                        sql_text = sql_text & " where " & where_clause & " order by gmt_event desc"
                    Else
                        sql_text = "Select count(*) from BelmeMex_test_event where " & where_clause
                    End If
                End If
            End If

            If count_only Then
                ' The DataSet is not filled here; whatever SQL was built, including the structure
                ' query, goes to GetCountOnly and its result is returned.
                Return _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, 0L)
            Else
                sql_command.CommandText = sql_text
                sql_command.Connection = sql_connection
                sql_adapter.SelectCommand = sql_command
                ' Starts at record 0 and stops after top_count rows, or reads all rows when
                ' top_count is 0.
                sql_adapter.Fill(return_dataset, 0, top_count, "q_belmemex_test_event")
                Return return_dataset.Tables("q_belmemex_test_event").Rows.Count
            End If

        End Function


    End Class

End Namespace
