' Builds and runs SQL Server SELECT statements for channel-related data: test locations, default
' calc factors, channel messages, numeric and character asset data, and test-event channel setups.
' Each query method reads a two-column parameter array of name/value pairs. It turns each pair
' with a non-empty value into a quoted equality filter ending in " and ". COUNT_ONLY, and in some
' methods STRUCTURE_ONLY, act as switches instead of filters. The two shared helpers double
' apostrophes in literal values before they are placed in the SQL text. Results are filled into
' the caller's DataSet under a table named for the query, and a row count, or a value from
' _clsDBGlobs.GetCountOnly, is returned.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBEACQrys

	''' <summary>
	''' Prepares a value for use inside a single-quoted SQL literal by doubling each apostrophe, so
	''' it's becomes it''s. Nothing or DBNull yields an empty string, and the filter then compares
	''' against ''.
	''' </summary>
	Private Shared Function SqlQuoteValue(ByVal value As Object) As String
		If value Is Nothing OrElse IsDBNull(value) Then Return ""
		Return Replace(CStr(value), "'", "''")
	End Function


	''' <summary>
	''' Normalizes an IN-list value into a parenthesized list of quoted literals. For example, ('A',
	''' B, 'C''D') loses its parentheses, splits into 'A', B and 'C''D', unwraps those to A, B and
	''' C'D, and becomes ('A','B','C''D').
	''' </summary>
	Private Shared Function SqlQuoteList(ByVal value As Object) As String
		Dim l_text As String = Trim(CStr(value))
		If l_text.StartsWith("(") AndAlso l_text.EndsWith(")") Then l_text = l_text.Substring(1, l_text.Length - 2)
		Dim l_items() As String = l_text.Split(","c)
		For l_index As Integer = 0 To l_items.Length - 1
			Dim l_item As String = Trim(l_items(l_index))
			' Stripping enclosing quotes and undoing doubled quotes first means an already-quoted
			' item is not quoted or doubled a second time when SqlQuoteValue re-quotes it.
			If l_item.Length >= 2 AndAlso l_item.StartsWith("'") AndAlso l_item.EndsWith("'") Then l_item = l_item.Substring(1, l_item.Length - 2).Replace("''", "'")
			l_items(l_index) = "'" & SqlQuoteValue(l_item) & "'"
		Next
		Return "(" & String.Join(",", l_items) & ")"
	End Function

	''' <summary>
	''' Returns test locations reached from channels through a distinct derived table of
	''' (belmemex_as_sect_id, belmemex_tech_class_id) pairs. Channel, segment and site filters apply
	''' inside that derived table, and all other names filter the joined BelmeMex_test_location rows
	''' outside it.
	''' </summary>
	Public Function q_belmemex_test_locations_by_channel_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		' Query name:   q_belmemex_test_locations_by_channel_id
		' Purpose:      This query returns test_locations with channel.
		' Pass in:      Variable array and dimension to replace in the Select Statement
		' Return: Integer = number of records returned.
		Dim l_sql As String
		Dim l_where_clause As String = ""
		Dim l_ts_channel_test_location_where_clause As String = ""
		Dim l_loop_index As Integer
		Dim l_count_flag As Boolean
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter
		Dim structure_only_flag As Boolean
		structure_only_flag = False

		' Column 0 of each row is the parameter name and column 1 its value. The whole loop must
		' finish before any SQL is assembled, because the flags it sets decide the statement's
		' shape.
		For l_loop_index = 0 To UBound(sql_parameters, 1)
			' A row whose value is empty adds no filter and sets no flag.
			If sql_parameters(l_loop_index, 1) <> "" Then
				' Names are matched after trimming trailing spaces and upper-casing, so
				' "channel_uuid " and "CHANNEL_UUID" take the same branch.
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					Case "STRUCTURE_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							structure_only_flag = True
						End If
					' These three filters go into the inner where clause on the channel, segment
					' and site tables. For example, CHANNEL_UUID=X produces
					' ts_channel_test_location.channel_uuid='X' there.
					Case "CHANNEL_UUID"
						l_ts_channel_test_location_where_clause = l_ts_channel_test_location_where_clause & "ts_channel_test_location.channel_uuid='" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case "SEGMENT_SITE"
						l_ts_channel_test_location_where_clause = l_ts_channel_test_location_where_clause & "segment_on_site.site_code ='" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case "SEGMENT_UUID"
						l_ts_channel_test_location_where_clause = l_ts_channel_test_location_where_clause & "channel_on_segment." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case Else
						' Any other name becomes a BelmeMex_test_location column filter, with the
						' column taken from SqlColumnName of the parameter name. It is applied
						' after the derived table is joined.
						l_where_clause = l_where_clause & "BelmeMex_test_location." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index

		' STRUCTURE_ONLY takes precedence over COUNT_ONLY and ignores every filter and
		' return_columns. The condition 1 = 2 returns no rows, but Fill still creates the table
		' with BelmeMex_test_location's columns.
		If structure_only_flag Then
			l_sql = "Select * FROM BelmeMex_test_location where 1 = 2 "
		Else
			If l_count_flag Then
				l_sql = "Select count(*) from "
			Else
				l_sql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from "
			End If
			' DISTINCT collapses location pairs reached through several channels or segments, so
			' each pair appears once before the join to BelmeMex_test_location.
			l_sql = l_sql & " (select distinct belmemex_as_sect_id,belmemex_tech_class_id from ts_channel_test_location left join channel_on_segment on channel_on_segment.channel_UUID=ts_channel_test_location.channel_UUID left join segment_on_site on channel_on_segment.segment_UUID = segment_on_site.segment_UUID "

			If l_ts_channel_test_location_where_clause <> "" Then
				' Each appended filter leaves a trailing " and ", which is handed to
				' ClsUtil.removeLastAndORInString before the clause is used.
				l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_ts_channel_test_location_where_clause)
			End If
			l_sql = l_sql & " ) as t1 left join BelmeMex_test_location on t1.belmemex_as_sect_id=BelmeMex_test_location.belmemex_as_sect_id and t1.belmemex_tech_class_id=BelmeMex_test_location.belmemex_tech_class_id "
			If l_where_clause <> "" Then
				l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
			End If
			' Ordering is left off the count form, where the single aggregate row has no
			' Test_Loc_ID to sort by.
			If Not l_count_flag Then l_sql = l_sql & " order by Test_Loc_ID"
		End If

		l_comm.CommandText = l_sql
		l_comm.Connection = sql_connection
		l_sqlAdapt.SelectCommand = l_comm
		' The table is named after the query, so the caller finds it under that name. If the
		' dataset already holds that table, Fill adds to it, and the returned count covers all of
		' its rows. In count mode, the table has one row holding the count(*) value.
		l_sqlAdapt.Fill(return_dataset, "q_belmemex_test_locations_by_channel_id")
		q_belmemex_test_locations_by_channel_id = return_dataset.Tables("q_belmemex_test_locations_by_channel_id").Rows.Count
	End Function
	''' <summary>
	''' Filters ref_scm_default_calc_factor directly: every name other than the two switches becomes
	''' an equality filter on that table. Rows are sorted by scm_physical_type unless only a count
	''' is requested.
	''' </summary>
	Function q_belmemex_ref_scm_default_calc_factor(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		' Query name:   q_belmemex_ref_scm_default_calc_factor
		' Purpose:      This query returns default calc factor records that satisfy the user input parameters.
		' Pass in:      Variable array and dimension to replace in the Select Statement
		' Return: Integer = number of records returned.
		Dim l_sql As String
		Dim l_where_clause As String = ""
		Dim l_loop_index As Integer
		Dim l_count_flag As Boolean
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter
		Dim structure_only_flag As Boolean
		structure_only_flag = False

		For l_loop_index = 0 To UBound(sql_parameters, 1)
			If sql_parameters(l_loop_index, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					Case "STRUCTURE_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							structure_only_flag = True
						End If
					Case Else
						l_where_clause = l_where_clause & "ref_scm_default_calc_factor." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index

		If structure_only_flag Then
			' STRUCTURE_ONLY returns the table's full column set with zero rows, regardless of
			' COUNT_ONLY, the filters or return_columns.
			l_sql = "Select * FROM ref_scm_default_calc_factor where 1 = 2 "
		Else
			If l_count_flag Then
				l_sql = "Select count(*) from ref_scm_default_calc_factor "
			Else
				l_sql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ref_scm_default_calc_factor "
			End If
			If l_where_clause <> "" Then
				l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
			End If
			If Not l_count_flag Then l_sql = l_sql & " order by scm_physical_type"
		End If
		l_comm.CommandText = l_sql
		l_comm.Connection = sql_connection
		l_sqlAdapt.SelectCommand = l_comm
		l_sqlAdapt.Fill(return_dataset, "q_belmemex_ref_scm_default_calc_factor")
		q_belmemex_ref_scm_default_calc_factor = return_dataset.Tables("q_belmemex_ref_scm_default_calc_factor").Rows.Count
	End Function
	''' <summary>
	''' Returns channel messages joined with message details and the channel's segment and site.
	''' This method has no STRUCTURE_ONLY switch, so that name would fall through to a messages
	''' column filter.
	''' </summary>
	Function q_belmemex_channel_messages(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		' Query name:   q_belmemex_channel_messages
		' Purpose:      This query returns channel messages that satisfy the user input parameters.
		' Pass in:      Variable array and dimension to replace in the Select Statement
		' Return: Integer = number of records returned.
		Dim l_sql_inner As String
		Dim l_searched_where_clause As String = ""
		Dim l_loop_index As Integer
		Dim l_count_flag As Boolean
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter

		l_count_flag = False
		For l_loop_index = 0 To UBound(sql_parameters, 1)
			If sql_parameters(l_loop_index, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					' These three names filter the channel_msgs link table, and any unlisted name
					' filters the messages table. For example, MSG_UUID=M becomes
					' channel_msgs.<column> = 'M', with the column from SqlColumnName.
					Case "CHANNEL_UUID", "MSG_UUID", "TEST_TYPE_ID"
						l_searched_where_clause = l_searched_where_clause & "channel_msgs." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case "SEGMENT_SITE"
						l_searched_where_clause = l_searched_where_clause & "segment_on_site.site_code ='" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case "SEGMENT_UUID"
						l_searched_where_clause = l_searched_where_clause & "channel_on_segment." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case Else
						l_searched_where_clause = l_searched_where_clause & "messages." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index

		' The same column-selecting statement serves both modes. In count mode, it is passed whole
		' to GetCountOnly instead of being rewritten as count(*).
		l_sql_inner = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from channel_msgs left join messages on channel_msgs.msg_UUID=messages.UUID left join channel_on_segment on channel_on_segment.channel_UUId=channel_msgs.channel_uuid left join segment_on_site on channel_on_segment.segment_UUID = segment_on_site.segment_UUID "
		If l_searched_where_clause <> "" Then
			l_sql_inner = l_sql_inner & " where " & ClsUtil.removeLastAndORInString(l_searched_where_clause)
		End If

		If l_count_flag Then
			' The second argument here is False, while the asset and test-setup queries pass True.
			q_belmemex_channel_messages = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_inner, False, 0)
		Else
			l_comm.CommandText = l_sql_inner
			l_comm.Connection = sql_connection
			l_sqlAdapt.SelectCommand = l_comm
			l_sqlAdapt.Fill(return_dataset, "q_belmemex_channel_messages")
			q_belmemex_channel_messages = return_dataset.Tables("q_belmemex_channel_messages").Rows.Count
		End If
	End Function
	''' <summary>
	''' Returns numeric asset data for assets on the segments that carry a channel. Results are
	''' filled into a table named q_belmemex_as_num_data, not the method's own name, so callers must
	''' look it up under that name.
	''' </summary>
	Function q_belmemex_as_num_on_asset_by_channel(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		' Query name:   q_belmemex_as_num_data
		' Purpose:      This query returns belmemex_as_num_data records that satisty the user input parameters.
		' Pass in:      Variable array and dimension to replace in the Select Statement
		' Return: Integer = number of records returned.
		Dim l_sql As String

		' The clause starts with the numeric-type condition, so it is never empty and the where
		' clause is always emitted. Because it tests a column of the left-joined reference table,
		' data rows without a matching reference type are excluded.
		Dim l_where_clause As String = "ref_belmemex_as_nc_type.num_or_chr='N' and "
		Dim l_loop_index, record_count As Integer
		Dim l_count_flag As Boolean
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter

		For l_loop_index = 0 To UBound(sql_parameters, 1)
			If sql_parameters(l_loop_index, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					Case "BELMEMEX_AS_NC_TYPE_ID_LIST"
						' BELMEMEX_AS_NC_TYPE_ID_LIST expects a comma-separated list, optionally
						' parenthesized and quoted, which SqlQuoteList rewrites into an IN list.
						l_where_clause = l_where_clause & "ref_belmemex_as_nc_type.belmemex_as_nc_type_id in " & SqlQuoteList(sql_parameters(l_loop_index, 1)) & " and "
					Case "CHANNEL_UUID"
						l_where_clause = l_where_clause & "channel_on_segment.channel_UUID = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case Else
						' Any unlisted name filters asset_num_data by the column SqlColumnName
						' gives for it.
						l_where_clause = l_where_clause & "asset_num_data." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index

		If l_count_flag Then
			l_sql = "SELECT count(*) "
		Else
			l_sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If
		' The inner join to asset_num_data drops segments whose assets have no numeric data. The
		' reference type is matched on three columns together: type code, db id and db site.
		l_sql = l_sql & " from channel_on_segment" & " left join asset_on_segment on channel_on_segment.segment_uuid=asset_on_segment.segment_uuid inner join asset_num_data on asset_num_data.asset_uuid=asset_on_segment.asset_uuid" & " left join ref_belmemex_as_nc_type on asset_num_data.an_type_code = ref_belmemex_as_nc_type.anc_type_code " & "AND asset_num_data.an_db_id = ref_belmemex_as_nc_type.anc_db_id " & "AND asset_num_data.an_db_site = ref_belmemex_as_nc_type.anc_db_site "
		If l_where_clause <> "" Then
			l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
		End If
		If l_count_flag Then
			' Count mode returns GetCountOnly's value directly and leaves return_dataset unused.
			record_count = _clsDBGlobs.GetCountOnly(sql_connection, l_sql, True, 0)
			Return record_count
		Else
			l_comm.CommandText = l_sql
			l_comm.Connection = sql_connection
			l_sqlAdapt.SelectCommand = l_comm
			l_sqlAdapt.Fill(return_dataset, "q_belmemex_as_num_data")
			q_belmemex_as_num_on_asset_by_channel = return_dataset.Tables("q_belmemex_as_num_data").Rows.Count
		End If
	End Function
	''' <summary>
	''' Mirrors the numeric query for character asset data, with the type filter fixed to 'C' and
	''' the rows filled into a table named q_belmemex_as_chr_data.
	''' </summary>
	Function q_belmemex_as_chr_on_asset_by_channel(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		' Query name:   q_belmemex_as_chr_data
		' Purpose:      This query returns belmemex_as_chr_data records that satisty the user input parameters.
		' Pass in:      Variable array and dimension to replace in the Select Statement
		' Return: Integer = number of records returned.
		Dim l_sql As String
		Dim l_where_clause As String = "ref_belmemex_as_nc_type.num_or_chr='C' and "
		Dim l_loop_index, record_count As Integer
		Dim l_count_flag As Boolean
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter
		For l_loop_index = 0 To UBound(sql_parameters, 1)
			If sql_parameters(l_loop_index, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					Case "BELMEMEX_AS_NC_TYPE_ID_LIST"
						l_where_clause = l_where_clause & "ref_belmemex_as_nc_type.belmemex_as_nc_type_id in " & SqlQuoteList(sql_parameters(l_loop_index, 1)) & " and "
					Case "CHANNEL_UUID"
						l_where_clause = l_where_clause & "channel_on_segment.channel_UUID = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case Else
						l_where_clause = l_where_clause & "asset_chr_data." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index
		If l_count_flag Then
			l_sql = "SELECT count(*) "
		Else
			l_sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If
		' The join chain matches the numeric query, except that it goes through asset_chr_data and
		' its ac_ columns.
		l_sql = l_sql & " from channel_on_segment" & " left join asset_on_segment on channel_on_segment.segment_uuid=asset_on_segment.segment_uuid " & " inner join asset_chr_data on asset_chr_data.asset_uuid=asset_on_segment.asset_uuid " & "left join ref_belmemex_as_nc_type on asset_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code " & "AND asset_chr_data.ac_db_id =ref_belmemex_as_nc_type.anc_db_id " & "AND asset_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site  "
		If l_where_clause <> "" Then
			l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
		End If
		If l_count_flag Then
			record_count = _clsDBGlobs.GetCountOnly(sql_connection, l_sql, True, 0)
			Return record_count
		Else
			l_comm.CommandText = l_sql
			l_comm.Connection = sql_connection
			l_sqlAdapt.SelectCommand = l_comm
			l_sqlAdapt.Fill(return_dataset, "q_belmemex_as_chr_data")
			q_belmemex_as_chr_on_asset_by_channel = return_dataset.Tables("q_belmemex_as_chr_data").Rows.Count
		End If
	End Function
	''' <summary>
	''' Queries BelmeMex_test_event_channel_test_setup with optional inclusive bounds on gmt_event.
	''' Here STRUCTURE_ONLY keeps the chosen column list and can combine with COUNT_ONLY.
	''' </summary>
	Function q_belmemex_test_event_channel_test_setup(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		'  Query name:   q_belmemex_test_event_channel_test_setup
		' Purpose:      This query returns channel data used for MDS and AMS
		' Pass in:      Variable array and dimension to replace in the Select Statement and where clause.
		' Return: Integer = number of records returned.
		Dim l_comm As New SqlClient.SqlCommand
		Dim l_sqlAdapt As New SqlClient.SqlDataAdapter
		Dim l_sql, l_where_clause As String, l_loop_index, l_record_count As Integer
		l_where_clause = ""
		Dim l_count_flag As Boolean = False
		Dim l_structure_only_flag As Boolean = False

		For l_loop_index = 0 To UBound(sql_parameters, 1)
			If sql_parameters(l_loop_index, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(l_loop_index, 0)))
					Case "COUNT_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_count_flag = True
						End If
					Case "STRUCTURE_ONLY"
						If CBool(sql_parameters(l_loop_index, 1) = 1) Then
							l_structure_only_flag = True
						End If
					' Supplying both MIN_GMT_EVENT and MAX_GMT_EVENT yields gmt_event >= min and
					' gmt_event <= max, an inclusive range compared as quoted literals.
					Case "MIN_GMT_EVENT"
						l_where_clause = l_where_clause & "BelmeMex_test_event_channel_test_setup.gmt_event >= '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case "MAX_GMT_EVENT"
						l_where_clause = l_where_clause & "BelmeMex_test_event_channel_test_setup.gmt_event <=  '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
					Case Else
						l_where_clause = l_where_clause & "BelmeMex_test_event_channel_test_setup." & SqlColumnName(sql_parameters(l_loop_index, 0)) & " = '" & SqlQuoteValue(sql_parameters(l_loop_index, 1)) & "' and "
				End Select
			End If
		Next l_loop_index

		If l_count_flag Then
			l_sql = "SELECT count(*) "
		Else
			l_sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		l_sql = l_sql & " from BelmeMex_test_event_channel_test_setup "
		' With STRUCTURE_ONLY, every collected filter is discarded in favour of 1=2. In count
		' mode, that gives a count of zero rather than a column layout.
		If l_structure_only_flag Then
			l_sql &= " where 1=2 "
		Else
			If l_where_clause <> "" Then
				l_sql = l_sql & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
			End If
		End If
		If l_count_flag Then
			l_record_count = _clsDBGlobs.GetCountOnly(sql_connection, l_sql, True, 0)
			Return l_record_count
		Else
			' Without COUNT_ONLY, the rows go into the caller's dataset and the table's row count
			' is returned.
			l_comm.CommandText = l_sql
			l_comm.Connection = sql_connection
			l_sqlAdapt.SelectCommand = l_comm
			l_sqlAdapt.Fill(return_dataset, "q_belmemex_test_event_channel_test_setup")
			Return return_dataset.Tables("q_belmemex_test_event_channel_test_setup").Rows.Count
		End If
	End Function
End Class
End Namespace
