' Builds and runs SQL SELECT queries for raw time data, numeric test-event properties, overrange
' ranges, exceptions, test text and measurement-location groups. Each query returns either a row
' count or the number of rows it filled into the caller's DataSet. Every public query reads a
' two-column array of name/value pairs, where COUNT_ONLY with value 1 switches to counting; in
' most queries the other non-empty pairs become conditions joined with AND. Filter values are
' escaped by EscapeTestQrySqlValue, and Case Else column names are bracketed by QuoteTestQryColumn
' before concatenation, while the last query binds its values as command parameters instead.
' Column lists come from _clsDBGlobs.BuildSelectColumns and most counts from
' _clsDBGlobs.GetCountOnly; in list mode return_dataset must be supplied, because Fill writes into
' it and the count is read back from the named table.
Namespace PDL
Partial Public Class clsDBTestQrys

	''' <summary>
	''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so a'b
	''' becomes a''b; Nothing or DBNull gives an empty string, which turns the condition into a
	''' comparison with ''.
	''' </summary>
	Private Shared Function EscapeTestQrySqlValue(ByVal value As Object) As String
		If value Is Nothing OrElse IsDBNull(value) Then
			Return ""
		End If
		Return Replace(CStr(value), "'", "''")
	End Function

	''' <summary>
	''' Turns a parameter name into a bracketed SQL Server identifier: surrounding spaces are
	''' trimmed and each ] is doubled so it stays inside the brackets, e.g. " ab]c " becomes
	''' [ab]]c].
	''' </summary>
	Private Shared Function QuoteTestQryColumn(ByVal name As Object) As String
		Return "[" & Replace(Trim(CStr(name)), "]", "]]") & "]"
	End Function

	''' <summary>
	''' Reads BelmeMex_sp_raw_data rows with their lookup tables, or counts the raw rows, and
	''' returns either the count or the row count of the dataset table query_time_data.
	''' </summary>
	Public Function query_time_data(ByVal sql_connection As SqlClient.SqlConnection,
								 ByVal sql_parameters(,) As Object,
								 ByVal return_columns(,) As Object,
                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim sql_text As String
		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter
		Dim count_option As Integer


		' Column 0 holds the name and column 1 the value; a row with an empty value is skipped
		' entirely, so COUNT_ONLY with "" leaves counting off.
		For ctr = 0 To UBound(sql_parameters)
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						' The late-bound comparison accepts 1 or "1"; any other non-empty numeric
						' value leaves count mode off.
						If sql_parameters(ctr, 1) = 1 Then
							count_only = True
						End If

					' Both GMT bounds are inclusive and are sent as quoted literals, so SQL Server
					' converts them to the column's type; giving both yields a closed range.
					Case "MIN_GMT_EVENT"
						sql_filter = sql_filter & "BelmeMex_sp_raw_data.gmt_event >= '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
					Case "MAX_GMT_EVENT"
						sql_filter = sql_filter & "BelmeMex_sp_raw_data.gmt_event <= '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
					Case Else
						' Any other name is treated as a raw-data column, e.g. {"sp_stream_id",
						' "7"} adds BelmeMex_sp_raw_data.[sp_stream_id] = '7' and . Each clause
						' ends with " and " so that the next clause or the final status condition
						' can follow.
						sql_filter = sql_filter & "BelmeMex_sp_raw_data." & QuoteTestQryColumn(sql_parameters(ctr, 0)) & " = '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
				End Select
			End If
		Next

		' In count mode the counted value is read with GetCountOnly rather than through Fill.
		If count_only Then
			' Counts rows of the raw table alone, without the lookup joins of the list query.
			sql_text = "Select count(*) from BelmeMex_sp_raw_data"
		Else
			' Every lookup is a left outer join, so a raw row stays even when a key has no match.
			' eng_unit_enum and ref_unit_type hang off eng_unit_type, and sp_stream_block,
			' signal_proc_blk and sp_blk_num_data chain from sp_stream, so each of these is
			' reached only through the table before it.
			sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_sp_raw_data " &
			"LEFT OUTER JOIN ave_synch_type ON BelmeMex_sp_raw_data.ave_sy_db_id =ave_synch_type.ave_sy_db_id AND " &
						 	"BelmeMex_sp_raw_data.ave_sy_db_site = ave_synch_type.ave_sy_db_site AND " &
							"BelmeMex_sp_raw_data.ave_sy_type_code = ave_synch_type.ave_sy_type_code  " &
			"LEFT OUTER JOIN ave_weight_type ON BelmeMex_sp_raw_data.ave_wt_db_id = ave_weight_type.ave_wt_db_id AND " &
							"BelmeMex_sp_raw_data.ave_wt_db_site =ave_weight_type.ave_wt_db_site AND " &
							"BelmeMex_sp_raw_data.ave_wt_type_code = ave_weight_type.ave_wt_type_code  " &
			"LEFT OUTER JOIN average_type ON BelmeMex_sp_raw_data.ave_db_id = average_type.ave_db_id AND " &
							"BelmeMex_sp_raw_data.ave_db_site = average_type.ave_db_site AND " &
							"BelmeMex_sp_raw_data.ave_type_code = average_type.ave_type_code " &
			"LEFT OUTER JOIN eng_unit_type ON BelmeMex_sp_raw_data.eu_db_id = eng_unit_type.eu_db_id AND " &
							"BelmeMex_sp_raw_data.eu_db_site = eng_unit_type.eu_db_site AND " &
							"BelmeMex_sp_raw_data.eu_type_code = eng_unit_type.eu_type_code " &
			"LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND " &
							"eng_unit_type.eu_db_site= eng_unit_enum.eu_db_site AND " &
							"eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code " &
			"LEFT OUTER JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code " &
			"LEFT OUTER JOIN sp_stream ON BelmeMex_sp_raw_data.sp_str_db_id =sp_stream.sp_str_db_id AND " &
							"BelmeMex_sp_raw_data.sp_str_db_site = sp_stream.sp_str_db_site AND " &
							"BelmeMex_sp_raw_data.sp_stream_id = sp_stream.sp_stream_id " &
			"LEFT OUTER JOIN sp_stream_block ON sp_stream.sp_str_db_id = sp_stream_block.sp_str_db_id AND " &
							"sp_stream.sp_str_db_site = sp_stream_block.sp_str_db_site AND " &
							"sp_stream.sp_stream_id = sp_stream_block.sp_stream_id " &
			"LEFT OUTER JOIN signal_proc_blk ON sp_stream_block.sp_blk_db_id = signal_proc_blk.sp_blk_db_id AND " &
							"sp_stream_block.sp_blk_db_site = signal_proc_blk.sp_blk_db_site AND " &
							"sp_stream_block.sp_block_id =signal_proc_blk.sp_block_id  " &
			"LEFT OUTER JOIN sp_blk_num_data ON signal_proc_blk.sp_blk_db_id =sp_blk_num_data.sp_blk_db_id AND " &
							"signal_proc_blk.sp_blk_db_site =sp_blk_num_data.sp_blk_db_site AND " &
							"signal_proc_blk.sp_block_id = sp_blk_num_data.sp_block_id " &
			"LEFT OUTER JOIN window_type ON BelmeMex_sp_raw_data.win_db_id =window_type.win_db_id AND " &
							"BelmeMex_sp_raw_data.win_db_site = window_type.win_db_site AND " &
							"BelmeMex_sp_raw_data.win_type_code = window_type.win_type_code"

		End If

		' The status condition closes the trailing " and " left by the loop, so it is added only
		' when at least one filter exists; with no filter there is no WHERE clause and rows of any
		' rstat_type_code are returned.
		If sql_filter <> "" Then
			sql_text = sql_text & " where " & sql_filter & " BelmeMex_sp_raw_data.rstat_type_code = 1"
		End If

		' Counting returns here, before ORDER BY is appended; count_option is passed as declared,
		' still 0.
		If count_only Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, count_option)
		End If

		If Not count_only Then
			' Rows are ordered by event time, and ordering_seq breaks ties between rows with the
			' same gmt_event.
			sql_text = sql_text & " order by gmt_event, BelmeMex_sp_raw_data.ordering_seq"
		End If
		sql_command.CommandText = sql_text
		sql_command.Connection = sql_connection

		SQLDataAdapter.SelectCommand = sql_command
		' Fill opens a closed connection itself and closes it afterwards. It creates
		' query_time_data on first use and adds to that table on later calls with the same
		' DataSet, so the returned count then includes the earlier rows.
		SQLDataAdapter.Fill(return_dataset, "query_time_data")

		Return return_dataset.Tables("query_time_data").Rows.Count
	End Function

	''' <summary>
	''' Lists numeric test-event properties with their measurement location and engineering unit;
	''' the inner joins keep a property only when both its location row and its unit row exist.
	''' </summary>
	Public Function q_belmemex_test_event_num_data_tmp(ByVal sql_connection As SqlClient.SqlConnection,
												 ByVal sql_parameters(,) As Object,
												 ByVal return_columns(,) As Object,
                                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim max_records As Integer
		Dim sql_text As String
		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter
        Dim useSelectAll As Boolean

		For ctr = 0 To UBound(sql_parameters)
			' A SHOW_ALL row needs a non-empty value to have any effect, and a later SHOW_ALL row
			' overrides an earlier one.
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ctr, 1) = 1 Then
							count_only = True
						End If
					Case "SHOW_ALL"
						If sql_parameters(ctr, 1) = 1 Then
							useSelectAll = True
						Else
							useSelectAll = False
						End If
					Case Else
                        sql_filter = sql_filter & "ref_belmemex_test_event_num_prop." & QuoteTestQryColumn(sql_parameters(ctr, 0)) & " = '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
				End Select
			End If
		Next

		' The parentheses join the property and location tables first, and that pair is then
		' matched to eng_unit_type on type code, db id and site together.
		sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " &
            "(ref_belmemex_test_event_num_prop " &
            "INNER JOIN ref_belmemex_meas_loc " &
            "ON (ref_belmemex_test_event_num_prop.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND (ref_belmemex_test_event_num_prop.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id)) " &
            "INNER JOIN eng_unit_type ON (ref_belmemex_meas_loc.eu_type_code = eng_unit_type.eu_type_code) AND (ref_belmemex_meas_loc.eu_db_id = eng_unit_type.eu_db_id) AND (ref_belmemex_meas_loc.eu_db_site = eng_unit_type.eu_db_site) "

		' WHERE, the exclusion and ORDER BY are added only when at least one column filter was
		' given; SHOW_ALL or COUNT_ONLY alone add no condition, so every joined row then comes
		' back unsorted.
		If Not sql_filter = "" Then
            sql_filter = ClsUtil.removeLastAndORInString(sql_filter)    'remove the extra unneeded AND from the sql_filter, if any.
			' With SHOW_ALL = 1 only the caller's conditions apply; otherwise, besides the
			' exclusion below, rows whose property ordering_seq is 0 or less are dropped.
			If useSelectAll Then
				sql_text = sql_text & " where " & sql_filter
			Else
                'We don't want any dups so lets exclude any mloc's that appear in this table
                sql_filter = sql_filter & " AND (ref_belmemex_meas_loc.belmemex_mloc_id NOT IN " &
                    "(SELECT belmemex_mloc_id  " &
                     "FROM ref_belmemex_test_mloc))"
                sql_text = sql_text & " where " & sql_filter & " AND ref_BelmeMex_test_event_num_prop.ordering_seq > 0 "
			End If
			sql_text = sql_text & " order by ref_belmemex_test_event_num_prop.ordering_seq"
        End If

		sql_command.CommandText = sql_text
		sql_command.Connection = sql_connection

		SQLDataAdapter.SelectCommand = sql_command
		' max_records keeps its default of 0, and Fill with a maximum of 0 reads every row from
		' start record 0 onward.
		SQLDataAdapter.Fill(return_dataset, 0, max_records, "q_belmemex_test_event_num_data_tmp")

		Return return_dataset.Tables("q_belmemex_test_event_num_data_tmp").Rows.Count
	End Function

	''' <summary>
	''' Lists or counts technical range rows of measurement-location types. Ranges are joined to
	''' every location of their type and, when a test type is given, to that location's test rows.
	''' </summary>
	Public Function q_belmemex_overrange(ByVal sql_connection As SqlClient.SqlConnection,
							   ByVal sql_parameters(,) As Object,
							   ByVal return_columns(,) As Object,
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim join_test_mloc As Boolean = False

		Dim sql_text As String
		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim count_option As Integer
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter


		For ctr = 0 To UBound(sql_parameters)
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ctr, 1) = 1 Then
							count_only = True
						End If
					' These two names are appended exactly as passed, unbracketed, against the
					' location and test-location tables; every other name falls to the range
					' table.
					Case "BELMEMEX_MLOC_ID"
						sql_filter = sql_filter & "ref_belmemex_meas_loc." & sql_parameters(ctr, 0) & " = '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
					Case "TEST_TYPE_ID"
						sql_filter = sql_filter & "ref_BelmeMex_test_mloc." & sql_parameters(ctr, 0) & " = '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
						' Records that the filter names ref_BelmeMex_test_mloc, so both query
						' forms add that join and the condition refers to a table present in FROM.
						join_test_mloc = True
					Case Else
						sql_filter = sql_filter & "ref_BelmeMex_tech_mloc_range." & QuoteTestQryColumn(sql_parameters(ctr, 0)) & " = '" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
				End Select
			End If
		Next

		If Not sql_filter = "" Then
			sql_filter = ClsUtil.removeLastAndORInString(sql_filter)    'remove the extra unneeded AND from the sql_filter, if any.
		End If

		If count_only Then
			If Not sql_filter = "" Then
                ' A range row joins to every location of its type, so the subquery collects the
                ' distinct matching range ids and the outer query counts range rows by id. One
                ' range that matches three locations therefore counts as 1, not 3.
                sql_text = "SELECT COUNT(belmemex_mloc_ovr_id) FROM ref_BelmeMex_tech_mloc_range WHERE belmemex_mloc_ovr_id IN " &
                    "(SELECT DISTINCT belmemex_mloc_ovr_id FROM ref_BelmeMex_tech_mloc_range INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_tech_mloc_range.belmemex_mloc_type_id = ref_BelmeMex_meas_loc.belmemex_mloc_type_id "

                If join_test_mloc = True Then
                    sql_text = sql_text &
                         "INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id "
                End If

                sql_text = sql_text & "WHERE " & sql_filter & ")"
            Else
                ' With no filter, every range row is counted directly, with no join.
                sql_text = "SELECT count(*) FROM ref_belmemex_tech_mloc_range "
            End If
            Dim count As Integer = _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, count_option)
            Return count
        Else
            ' DISTINCT collapses the repeated rows the join yields when several locations share a
            ' type, as far as the selected columns are equal.
            sql_text = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_tech_mloc_range INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_tech_mloc_range.belmemex_mloc_type_id = ref_BelmeMex_meas_loc.belmemex_mloc_type_id "

			If Not sql_filter = "" Then
				' join_test_mloc is only set together with a condition, so checking it inside the
				' filter branch covers every case that needs the test-location join.
				If join_test_mloc = True Then
					sql_text = sql_text & "INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id "
				End If

				sql_text = sql_text & " WHERE " & sql_filter
			End If

			sql_command.CommandText = sql_text
			sql_command.Connection = sql_connection

			SQLDataAdapter.SelectCommand = sql_command
			SQLDataAdapter.Fill(return_dataset, "overrange_list")

			Return return_dataset.Tables("overrange_list").Rows.Count
		End If
	End Function


	''' <summary>
	''' Counts or lists every row of ref_belmemex_exception; no filter is ever applied.
	''' </summary>
	Public Function q_belmemex_exception(ByVal sql_connection As SqlClient.SqlConnection,
								 ByVal sql_parameters(,) As Object,
								 ByVal return_columns(,) As Object,
                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim sql_text As String
		Dim count_only As Boolean
		Dim count_option As Integer
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter

		For ctr = 0 To UBound(sql_parameters)
			' Only COUNT_ONLY is read here; all other parameters are ignored, and an empty value
			' is skipped before the comparison with 1.
			If UCase(RTrim(sql_parameters(ctr, 0))) = "COUNT_ONLY" Then
				If sql_parameters(ctr, 1) <> "" AndAlso sql_parameters(ctr, 1) = 1 Then
					count_only = True
				End If
			End If
		Next

		If count_only Then
			sql_text = "SELECT count(*) from ref_belmemex_exception"

			Dim count As Integer = _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, count_option)
			Return count
		Else
            sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_exception"

			sql_command.CommandText = sql_text
			sql_command.Connection = sql_connection

			SQLDataAdapter.SelectCommand = sql_command
			SQLDataAdapter.Fill(return_dataset, "exception_list")

			Return return_dataset.Tables("exception_list").Rows.Count
		End If
	End Function

	''' <summary>
	''' Counts or lists every row of the test text table; as with the exception query, no filter is
	''' applied.
	''' </summary>
	Public Function q_belmemex_test_text(ByVal sql_connection As SqlClient.SqlConnection,
										 ByVal sql_parameters(,) As Object,
										 ByVal return_columns(,) As Object,
                                         Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim sql_text As String
		Dim count_only As Boolean
		Dim count_option As Integer
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter

		For ctr = 0 To UBound(sql_parameters)
			' Only COUNT_ONLY is read here; all other parameters are ignored, and an empty value
			' is skipped before the comparison with 1.
			If UCase(RTrim(sql_parameters(ctr, 0))) = "COUNT_ONLY" Then
				If sql_parameters(ctr, 1) <> "" AndAlso sql_parameters(ctr, 1) = 1 Then
					count_only = True
				End If
			End If
		Next

		If count_only Then
			sql_text = "SELECT count(*) from ref_belmemex_test_text"

			Dim count As Integer = _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, count_option)
			Return count
		Else
            sql_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_test_text"

			sql_command.CommandText = sql_text
			sql_command.Connection = sql_connection

			SQLDataAdapter.SelectCommand = sql_command
			SQLDataAdapter.Fill(return_dataset, "test_text_list")

			Return return_dataset.Tables("test_text_list").Rows.Count
		End If
	End Function


	''' <summary>
	''' Lists aa_belmemex_global_mloc rows joined to their measurement location, test locations and
	''' test types, severity, ref_BelmeMex_aa_meas_loc row and location type; all joins are inner,
	''' so a row lacking any of these is left out.
	''' </summary>
	Public Function q_belmemex_aa_mlocs_by_belmemex_global(ByVal sql_connection As SqlClient.SqlConnection,
							   ByVal sql_parameters(,) As Object,
							   ByVal return_columns(,) As Object,
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim max_records As Integer
		Dim sql_text As String
		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter

		For ctr = 0 To UBound(sql_parameters)
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ctr, 1) = 1 Then
							count_only = True
						End If
					' Test type and section ids filter on ref_belmemex_test_mloc; every other name
					' filters on aa_belmemex_global_mloc.
					Case "TEST_TYPE_ID", "BELMEMEX_AS_SECT_ID"
						sql_filter = sql_filter & "ref_belmemex_test_mloc." & sql_parameters(ctr, 0) & "='" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
					Case Else
						sql_filter = sql_filter & "aa_belmemex_global_mloc." & QuoteTestQryColumn(sql_parameters(ctr, 0)) & "='" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
				End Select
			End If
		Next

		' Severity is matched by severity_rank_id against severity_type.severity_rank. DISTINCT
		' removes repeats, e.g. a location listed under several test types when no test column is
		' selected.
		sql_text = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
		" FROM aa_belmemex_global_mloc " &
		"INNER JOIN ref_BelmeMex_meas_loc ON aa_belmemex_global_mloc.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id AND aa_belmemex_global_mloc.belmemex_mloc_id =ref_BelmeMex_meas_loc.belmemex_mloc_id  " &
		"INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id =ref_BelmeMex_test_mloc.belmemex_as_sect_id  " &
		"INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_test_mloc.test_type_id= ref_BelmeMex_test_type.test_type_id  " &
		"INNER JOIN severity_type ON aa_belmemex_global_mloc.severity_rank_id = severity_type.severity_rank " &
		"INNER JOIN ref_BelmeMex_aa_meas_loc ON ref_BelmeMex_meas_loc.belmemex_mloc_id= ref_BelmeMex_aa_meas_loc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id " &
		"INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id "

		' The sort by location id and calc_type_id is appended only together with a filter;
		' without one the rows come back in no defined order.
		If Not sql_filter = "" Then
            sql_filter = ClsUtil.removeLastAndORInString(sql_filter)    'remove the extra unneeded AND from the sql_filter, if any.
			sql_text = sql_text & " where " & sql_filter & " ORDER BY aa_belmemex_global_mloc.belmemex_mloc_id, aa_belmemex_global_mloc.calc_type_id"
		End If

		sql_command.CommandText = sql_text
		sql_command.Connection = sql_connection

		SQLDataAdapter.SelectCommand = sql_command
		' As above, a max_records of 0 makes Fill read all rows.
		SQLDataAdapter.Fill(return_dataset, 0, max_records, "q_belmemex_aa_mlocs_by_belmemex_global")

		Return return_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Rows.Count
	End Function

	'we also need the ref_BelmeMex_aa_meas_loc (we need the other side of the join to the type table, which is on aa measurement location), 
	'but I don't touch it because its not needed for on the potential fix of the system alarm current from our side
	'Oct. 26 2011, This table is fine, dont change it, we were trying to make it work for the current summary, but that doesn't need this code 
	Public Function q_belmemex_aa_mlocs_grp_by_asset_type(ByVal sql_connection As SqlClient.SqlConnection,
								   ByVal sql_parameters(,) As Object,
								   ByVal return_columns(,) As Object,
                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim max_records As Integer
		Dim sql_text As String
		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim ctr As Integer
		Dim sql_command As New SqlClient.SqlCommand
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter

		For ctr = 0 To UBound(sql_parameters)
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ctr, 1) = 1 Then
							count_only = True
						End If

					' Like the test-location names below, these names are appended as written, so
					' the caller's spelling becomes the column name.
					Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
						sql_filter = sql_filter & "ref_belmemex_asset_type." & sql_parameters(ctr, 0) & "='" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
					Case "TEST_TYPE_ID", "BELMEMEX_AS_SECT_ID"
						sql_filter = sql_filter & "ref_belmemex_test_mloc." & sql_parameters(ctr, 0) & "='" & EscapeTestQrySqlValue(sql_parameters(ctr, 1)) & "' and "
				End Select
			End If
		Next

        ' The nested join pairs ref_BelmeMex_aa_meas_loc with ref_BelmeMex_aa_mloc_grp first, and
        ' the following ON clause then ties that pair to ref_BelmeMex_as_sect_type, so moving
        ' either ON clause changes which rows match.
        sql_text = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
            " from ref_BelmeMex_asset_type " &
            "INNER JOIN asset_type ON ref_BelmeMex_asset_type.as_db_site =asset_type.as_db_site  " &
            "INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id= ref_BelmeMex_as_sect_type.belmemex_as_type_id  " &
                "INNER JOIN ref_BelmeMex_aa_meas_loc  " &
                "    INNER JOIN ref_BelmeMex_aa_mloc_grp ON ref_BelmeMex_aa_meas_loc.belmemex_mloc_type_id =ref_BelmeMex_aa_mloc_grp.belmemex_mloc_type_id AND ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id =ref_BelmeMex_aa_mloc_grp.belmemex_as_sect_id  " &
                "ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id =ref_BelmeMex_aa_mloc_grp.belmemex_as_sect_id  " &
            "INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id AND ref_BelmeMex_aa_meas_loc.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id " &
            "INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " &
            "INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_aa_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id "

        If Not sql_filter = "" Then
            sql_filter = ClsUtil.removeLastAndORInString(sql_filter)    'remove the extra unneeded AND from the sql_filter, if any.
            sql_text = sql_text & " where " & sql_filter
        End If
        ' Unlike the filter, the sort is always applied, grouping rows by section and then by the
        ' group's ordering_seq.
        sql_text = sql_text & " order by ref_belmemex_aa_mloc_grp.belmemex_as_sect_id, ref_belmemex_aa_mloc_grp.ordering_seq"

		sql_command.CommandText = sql_text
		sql_command.Connection = sql_connection

		SQLDataAdapter.SelectCommand = sql_command
		SQLDataAdapter.Fill(return_dataset, 0, max_records, "q_belmemex_aa_mlocs_grp_by_asset_type")

		Return return_dataset.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Rows.Count
	End Function


	''' <summary>
	''' The measurement-location groups of one asset's type (getAAGrpByAssetList, also merged into
	''' getModel): the joins of q_belmemex_aa_mlocs_grp_by_asset_type, reached from the asset's type.
	''' ASSET_UUID filters the asset, TEST_TYPE_ID and BELMEMEX_AS_SECT_ID the test locations; other
	''' names are ignored, as there.
	''' </summary>
	Public Function q_belmemex_aa_mlocs_grp_by_asset(ByVal sql_connection As SqlClient.SqlConnection,
								   ByVal sql_parameters(,) As Object,
								   ByVal return_columns(,) As Object,
								   Optional ByVal return_dataset As DataSet = Nothing) As Integer

		Dim sql_filter As String = ""
		Dim count_only As Boolean
		Dim sql_command As New SqlClient.SqlCommand

		' Each value is bound as @p plus its row index, so names stay unique even when a key
		' repeats. For example, ASSET_UUID in rows 0 and 3 gives @p0 and @p3, and both must match.
		For ctr As Integer = 0 To UBound(sql_parameters)
			If sql_parameters(ctr, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ctr, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ctr, 1) = 1 Then count_only = True
					Case "ASSET_UUID"
						sql_filter = sql_filter & "asset.UUID = @p" & ctr & " and "
						' Values are sent as strings, and SQL Server converts them when comparing
						' them with the column types.
						sql_command.Parameters.AddWithValue("@p" & ctr, CStr(sql_parameters(ctr, 1)))
					Case "TEST_TYPE_ID"
						sql_filter = sql_filter & "ref_belmemex_test_mloc.test_type_id = @p" & ctr & " and "
						sql_command.Parameters.AddWithValue("@p" & ctr, CStr(sql_parameters(ctr, 1)))
					Case "BELMEMEX_AS_SECT_ID"
						sql_filter = sql_filter & "ref_belmemex_test_mloc.belmemex_as_sect_id = @p" & ctr & " and "
						sql_command.Parameters.AddWithValue("@p" & ctr, CStr(sql_parameters(ctr, 1)))
				End Select
			End If
		Next

		' Unlike q_belmemex_aa_mlocs_grp_by_asset_type, asset matches its type row on site, id and
		' type code together. The FROM part is kept in one string so the count and list queries
		' share identical joins and filters.
		Dim sql_from As String = " from asset " &
			"INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
			"INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id= ref_BelmeMex_as_sect_type.belmemex_as_type_id  " &
			"INNER JOIN ref_BelmeMex_aa_meas_loc  " &
			"    INNER JOIN ref_BelmeMex_aa_mloc_grp ON ref_BelmeMex_aa_meas_loc.belmemex_mloc_type_id =ref_BelmeMex_aa_mloc_grp.belmemex_mloc_type_id AND ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id =ref_BelmeMex_aa_mloc_grp.belmemex_as_sect_id  " &
			"ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id =ref_BelmeMex_aa_mloc_grp.belmemex_as_sect_id  " &
			"INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id AND ref_BelmeMex_aa_meas_loc.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id " &
			"INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " &
			"INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_aa_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id "
		Dim sql_where As String = ""
		' The helper drops the final " and " left by the loop before WHERE is added.
		If sql_filter <> "" Then sql_where = " where " & ClsUtil.removeLastAndORInString(sql_filter)

		' ExecuteScalar needs sql_connection to be open already, whereas Fill opens and closes a
		' closed connection on its own.
		sql_command.Connection = sql_connection
		If count_only Then
			' The derived table grp holds the distinct section id, group ordering_seq and location
			' id combinations, so the count does not depend on return_columns. The list query's
			' DISTINCT over other columns can therefore return a different number of rows.
			sql_command.CommandText = "SELECT count(*) from (SELECT DISTINCT ref_BelmeMex_aa_mloc_grp.belmemex_as_sect_id, ref_BelmeMex_aa_mloc_grp.ordering_seq, ref_BelmeMex_meas_loc.belmemex_mloc_id" & sql_from & sql_where & ") grp"
			' count(*) always yields exactly one row, so the scalar is never empty.
			Return CInt(sql_command.ExecuteScalar())
		End If
		sql_command.CommandText = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & sql_from & sql_where &
			" order by ref_belmemex_aa_mloc_grp.belmemex_as_sect_id, ref_belmemex_aa_mloc_grp.ordering_seq"
		' The adapter reuses sql_command, so the parameters bound in the loop go with the list
		' query as well.
		Dim SQLDataAdapter As New SqlClient.SqlDataAdapter(sql_command)
		SQLDataAdapter.Fill(return_dataset, "q_belmemex_aa_mlocs_grp_by_asset")
		Return return_dataset.Tables("q_belmemex_aa_mlocs_grp_by_asset").Rows.Count
	End Function

End Class
End Namespace
