' Builds and runs parameterised SELECT queries against SQL Server for test set-ups, their global
' and per-asset numeric data, list values and probes, and loads each result into a caller-supplied
' DataSet under a fixed table name. Most methods share one pattern: walk the name/value criteria
' array, add a bracketed column filter and a numbered parameter for each non-empty value, join the
' filters with "and", then let a SqlDataAdapter fill the table. Some criteria names are switches
' rather than filters, and some methods add an OR group built from a test-type DataSet. Each
' method returns the row count of its named table, not the count of rows the query added.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

	''' <summary>
	''' Trims the name, doubles any closing bracket and wraps the result in brackets, so a name such
	''' as "a]b" becomes "[a]]b]" and is always read as a single identifier.
	''' </summary>
	Private Shared Function ColumnIdentifier(ByVal column_name As Object) As String
		Return "[" & Trim(CStr(column_name)).Replace("]", "]]") & "]"
	End Function

	''' <summary>
	''' Returns numeric data joined to set-up, asset, test, engineering-unit, technology and
	''' list-value tables. Column 0 of sql_parameters holds criteria names and column 1 holds
	''' values. return_dataset must be supplied, because the adapter fills it and its table is read
	''' for the count.
	''' </summary>
	Public Function q_belmemex_ts_num_data_by_asset_with_ts_caption(ByVal sql_connection As Data.SqlClient.SqlConnection, _
															   ByVal sql_parameters(,) As Object, _
		 													   ByVal return_columns(,) As Object, _
															   Optional ByVal return_dataset As Data.DataSet = Nothing, Optional ByVal test_type_list_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String
		Dim structure_only As Boolean = False
		Dim count_only As Boolean = False
		Dim planning_only As Boolean = False

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		' Rows with an empty value are skipped. Each parameter is named after its row index, so
		' names stay unique when rows are skipped. For example, an empty row 0 and ASSET_ID = "5"
		' in row 1 give "ts_asset_num_data.[ASSET_ID]=@p1 and ". Names are matched without regard
		' to case or trailing spaces.
		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(i, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(i, 1) = 1 Then count_only = True
						Continue For
					Case "STRUCTURE_ONLY"
						If sql_parameters(i, 1) = 1 Then structure_only = True
						Continue For
					' These three names filter the data table. BELMEMEX_TECH_CLASS_ID filters the
					' tech-class table, and every other name is taken as a set-up column. The
					' switch names add no filter because Continue For skips them.
					Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
						where_str = where_str & "ts_asset_num_data." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
					Case "BELMEMEX_TECH_CLASS_ID"
						where_str = where_str & "ref_BelmeMex_tech_class." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
					Case Else
						where_str = where_str & "ref_BelmeMex_ts_setup." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
				End Select
			End If
		Next

		If Not test_type_list_dataset Is Nothing Then
			If test_type_list_dataset.Tables(0).Rows.Count > 0 Then

				' The OR group comes after the trailing "and " of any earlier filters, so it is
				' one more condition that must hold. If there are no other filters, the WHERE
				' clause holds only this group.
				where_str = where_str & " ("
				For j = 0 To test_type_list_dataset.Tables(0).Rows.Count - 1
					Dim sect_test_type_row As Data.DataRow = test_type_list_dataset.Tables(0).Rows(j)
					where_str = where_str & " (ref_BelmeMex_ts_setup.belmemex_as_sect_id=@s" & j & " and ref_BelmeMex_ts_setup.test_type_id =@t" & j & ") "
					' The section id is read from the row's ref_belmemex_as_sect_id column but
					' compared against belmemex_as_sect_id. Values are passed uncast so they keep
					' the row's column types.
					sql_cmd.Parameters.AddWithValue("@s" & j, sect_test_type_row("ref_belmemex_as_sect_id"))
					sql_cmd.Parameters.AddWithValue("@t" & j, sect_test_type_row("test_type_id"))
					sect_test_type_row = Nothing
					' "or" goes only between pairs. Two rows give " ( (…@s0 and …@t0)  or  (…@s1
					' and …@t1) ) ".
					If j < test_type_list_dataset.Tables(0).Rows.Count - 1 Then
						where_str = where_str & " or "
					End If
				Next
				where_str = where_str & ") "
			End If
		End If

		' "1 = 2" matches no rows, so the adapter creates only the ts_asset_num_data columns and
		' the method returns 0. The filters and the OR group built above are not used in this
		' case.
		If structure_only = True Then
			sql_command_str = "Select * from ts_asset_num_data where 1 = 2"
		Else
			' DISTINCT folds together the duplicate rows the joins produce. The LEFT JOIN keeps a
			' data row that has no list value matching its data_value, and the list columns are
			' then null.
			sql_command_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " _
							& "ts_asset_num_data INNER JOIN ref_BelmeMex_ts_setup ON ts_asset_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id " _
							& "INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id " _
							& "INNER JOIN asset ON ts_asset_num_data.asset_UUID= asset.UUID  " _
							& "INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_ts_setup.test_type_id =ref_BelmeMex_test_type.test_type_id  " _
							& "INNER JOIN eng_unit_type ON ref_BelmeMex_ts_setup.eu_db_site = eng_unit_type.eu_db_site AND ref_BelmeMex_ts_setup.eu_db_id = eng_unit_type.eu_db_id AND ref_BelmeMex_ts_setup.eu_type_code = eng_unit_type.eu_type_code " _
							& "INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code  " _
							& "INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id AND ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id " _
							& "INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_test_type.test_type_id = ref_BelmeMex_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id " _
							& "INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id " _
							& "INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id " _
							& " LEFT JOIN ref_BelmeMex_ts_list_values ON ref_BelmeMex_ts_setup.ts_list_id = ref_BelmeMex_ts_list_values.ts_list_id AND ts_asset_num_data.data_value = ref_BelmeMex_ts_list_values.ts_list_value "
			' With no criteria and no test-type rows, the query returns every joined row.
			If where_str <> "" Then
				sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
			End If
		End If

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		' Start record 0 and maxRecords 0 load all rows. If the DataSet already holds a table of
		' this name, Fill adds to it, so the count returned below includes any earlier rows.
		sql_da.Fill(return_dataset, 0, 0, "q_belmemex_ts_num_data_by_asset")

		Return return_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows.Count

	End Function

	''' <summary>
	''' Returns global set-ups made by a user, joined to the creating agent. The same criteria array
	''' is used. COUNT_ONLY only sets a flag and adds no filter, and any other name except
	''' TEST_TYPE_ID filters ts_user_global.
	''' </summary>
	Public Function q_belmemex_ts_by_user_global(ByVal sql_connection As Data.SqlClient.SqlConnection, _
														 ByVal sql_parameters(,) As Object, _
															 ByVal return_columns(,) As Object, _
														Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String
		Dim count_only As Boolean = False

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then

				Select Case UCase(RTrim(sql_parameters(i, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(i, 1) = 1 Then count_only = True
					' TEST_TYPE_ID is qualified with ref_BelmeMex_ts_setup, which is joined (through
					' the set-up's values) into the FROM clause only when this criterion is given.
					Case "TEST_TYPE_ID"
						where_str = where_str & "ref_BelmeMex_ts_setup." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
					Case Else
						where_str = where_str & "ts_user_global." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
				End Select
			End If
		Next

		sql_command_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ts_user_global " _
												& " INNER JOIN agent ON ts_user_global.by_agent_uuid = agent.agent_uuid "
		' The check works on the built text, so the data and set-up joins are added only when a
		' TEST_TYPE_ID filter is present. DISTINCT then folds the several data rows of one global
		' set-up back into one row. Return columns may name ref_BelmeMex_ts_setup only in that
		' case.
		If where_str.Contains("ref_BelmeMex_ts_setup.") Then
			sql_command_str = sql_command_str & " INNER JOIN ts_user_global_num_data ON ts_user_global.user_g_ts_id = ts_user_global_num_data.user_g_ts_id INNER JOIN ref_BelmeMex_ts_setup ON ts_user_global_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id "
		End If

		If where_str <> "" Then
			sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If


		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		' Loads all rows into "q_belmemex_ts_by_user_global". As with the other fills, the count
		' includes any rows already in a table of that name.
		sql_da.Fill(return_dataset, 0, 0, "q_belmemex_ts_by_user_global")

		Return return_dataset.Tables("q_belmemex_ts_by_user_global").Rows.Count

	End Function

	''' <summary>
	''' Same as the user version, but for ts_belmemex_global and its ts_belmemex_global_num_data
	''' table. The data and set-up joins are again added only when TEST_TYPE_ID is among the
	''' criteria.
	''' </summary>
	Public Function q_belmemex_ts_by_belmemex_global(ByVal sql_connection As Data.SqlClient.SqlConnection, _
														 ByVal sql_parameters(,) As Object, _
														 ByVal return_columns(,) As Object, _
														Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String
		Dim count_only As Boolean = False

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then

				Select Case UCase(RTrim(sql_parameters(i, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(i, 1) = 1 Then count_only = True
					Case "TEST_TYPE_ID"
						where_str = where_str & "ref_BelmeMex_ts_setup." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
					Case Else
						where_str = where_str & "ts_belmemex_global." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
				End Select
			End If
		Next


		sql_command_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ts_belmemex_global " _
												 & " INNER JOIN agent ON ts_belmemex_global.by_agent_uuid = agent.agent_uuid "
		If where_str.Contains("ref_BelmeMex_ts_setup.") Then
			sql_command_str = sql_command_str & " INNER JOIN ts_belmemex_global_num_data ON ts_belmemex_global.belmemex_g_ts_id = ts_belmemex_global_num_data.belmemex_g_ts_id INNER JOIN ref_BelmeMex_ts_setup ON ts_belmemex_global_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id "
		End If


		If where_str <> "" Then
			sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If


		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		sql_da.Fill(return_dataset, 0, 0, "q_belmemex_ts_by_belmemex_global")

		Return return_dataset.Tables("q_belmemex_ts_by_belmemex_global").Rows.Count

	End Function

	''' <summary>
	''' Each non-empty criterion, whatever its name, becomes a filter on
	''' ref_BelmeMex_ts_list_values. No names act as switches here.
	''' </summary>
	Public Function q_belmemex_ts_list_values(ByVal sql_connection As Data.SqlClient.SqlConnection, _
														 ByVal sql_parameters(,) As Object, _
													  ByVal return_columns(,) As Object, _
													 Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then
				where_str = where_str & "ref_BelmeMex_ts_list_values." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
				sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
			End If
		Next

		' Plain SELECT without DISTINCT, so duplicate list rows are kept. ORDER BY is added after
		' the WHERE clause, so the rows always come in ordering_seq order, even when there is no
		' filter.
		sql_command_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ref_BelmeMex_ts_list_values "

		If where_str <> "" Then
			sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If
		sql_command_str = sql_command_str & " order by ref_BelmeMex_ts_list_values.ordering_seq"

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		sql_da.Fill(return_dataset, 0, 0, "q_belmemex_ts_list_values")

		Return return_dataset.Tables("q_belmemex_ts_list_values").Rows.Count

	End Function

	''' <summary>
	''' Reads probe definitions. COUNT_ONLY = 1 turns the query into a count, and every other
	''' non-empty criterion filters ref_BelmeMex_probes.
	''' </summary>
	Public Function q_belmemex_test_probe(ByVal sql_connection As Data.SqlClient.SqlConnection, _
							 ByVal sql_parameters(,) As Object, _
								 ByVal return_columns(,) As Object, _
								Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String
		Dim count_only As Boolean

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then
				If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
					If sql_parameters(i, 1) = 1 Then count_only = True
				Else
					where_str = where_str & "ref_BelmeMex_probes." & ColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
					sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
				End If
			End If
		Next

		' A count query yields a single row whose one column holds the number. Rows.Count below is
		' then 1, so callers must read the value from that row.
		If count_only = True Then
			sql_command_str = "Select count(*) FROM ref_BelmeMex_probes"
		Else
			sql_command_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_probes "
		End If

		If where_str <> "" Then
			sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		' ORDER BY is left off the count query. There, name is neither grouped nor aggregated, and
		' SQL Server would reject it.
		If Not count_only Then
			sql_command_str = sql_command_str & " order by name"
		End If

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		' This overload has no start or maximum record arguments and loads every row into the
		' named table.
		sql_da.Fill(return_dataset, "q_belmemex_test_probe")

		Return return_dataset.Tables("q_belmemex_test_probe").Rows.Count

	End Function

	''' <summary>
	''' Reads probes attached to test set-ups, left-joined to the probe reference table so a set-up
	''' probe with no matching reference row is still returned. It supports COUNT_ONLY,
	''' STRUCTURE_ONLY and an optional OR group of section/test-type pairs taken from the first
	''' table of test_type_list_dataset.
	''' </summary>
	Public Function q_belmemex_ts_probe(ByVal sql_connection As Data.SqlClient.SqlConnection, _
								   ByVal sql_parameters(,) As Object, _
								   ByVal return_columns(,) As Object, _
								   Optional ByVal return_dataset As Data.DataSet = Nothing, _
								   Optional ByVal test_type_list_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String
		' Has no initializer, so it starts as False.
		Dim count_only As Boolean
		Dim structure_only As Boolean = False

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(i, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(i, 1) = 1 Then count_only = True
						Continue For
					Case "STRUCTURE_ONLY"
						If sql_parameters(i, 1) = 1 Then structure_only = True
						Continue For
					Case Else
						where_str = where_str & "ts_probe." & ColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
						sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
				End Select
			End If
		Next

		' Built the same way as the group in the numeric-data query. The section id comes from
		' each row's ref_belmemex_as_sect_id column and the test type from test_type_id, so the
		' first table must have both columns.
		If Not test_type_list_dataset Is Nothing Then
			If test_type_list_dataset.Tables(0).Rows.Count > 0 Then

				where_str = where_str & " ("
				For j = 0 To test_type_list_dataset.Tables(0).Rows.Count - 1
					Dim sect_test_type_row As Data.DataRow = test_type_list_dataset.Tables(0).Rows(j)
					' These column names are unqualified, so each must exist in only one of
					' ts_probe and ref_BelmeMex_probes, or SQL Server reports them as ambiguous.
					where_str = where_str & " (belmemex_as_sect_id=@s" & j & " and test_type_id =@t" & j & ") "
					sql_cmd.Parameters.AddWithValue("@s" & j, sect_test_type_row("ref_belmemex_as_sect_id"))
					sql_cmd.Parameters.AddWithValue("@t" & j, sect_test_type_row("test_type_id"))
					sect_test_type_row = Nothing
					If j < test_type_list_dataset.Tables(0).Rows.Count - 1 Then
						where_str = where_str & " or "
					End If
				Next
				where_str = where_str & ")      "
			End If
		End If

		' STRUCTURE_ONLY takes precedence over COUNT_ONLY and returns the empty ts_probe schema
		' with a count of 0.
		If structure_only = True Then
			sql_command_str = "Select * FROM ts_probe where 1 = 2"
		Else
			If count_only = True Then
				' The count query has no join to ref_BelmeMex_probes, so any filter or OR-group
				' column it uses must exist in ts_probe.
				sql_command_str = "Select count(*) FROM ts_probe"
			Else
				sql_command_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_probe " & _
				"LEFT OUTER JOIN  ref_BelmeMex_probes ON ts_probe.probe_id = ref_BelmeMex_probes.probe_id "
			End If


			' Sorting by name happens only inside this branch. Rows come back sorted only when at
			' least one filter or test-type pair was given, and never for the count query.
			If where_str <> "" Then
				sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str)
				If Not count_only Then
					sql_command_str = sql_command_str & " order by name"
				End If
			End If
		End If

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		' Loads all rows. After a count query, Rows.Count is 1 and the number is in that row.
		sql_da.Fill(return_dataset, "q_belmemex_ts_probe")

		Return return_dataset.Tables("q_belmemex_ts_probe").Rows.Count

	End Function

	''' <summary>
	''' Ignores its criteria and return columns. It always loads the ts_probe columns with no rows
	''' and returns 0 for an empty table, so callers get a typed table they can add rows to.
	''' </summary>
	Public Function q_belmemex_ts_probe_tmp(ByVal sql_connection As Data.SqlClient.SqlConnection, _
							 ByVal sql_parameters(,) As Object, _
								 ByVal return_columns(,) As Object, _
								Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim sql_command_str As String

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		sql_command_str = "SELECT * FROM ts_probe where 1 = 2"

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		sql_da.Fill(return_dataset, "q_belmemex_ts_probe_tmp")

		Return return_dataset.Tables("q_belmemex_ts_probe_tmp").Rows.Count

	End Function

	Public Function q_belmemex_probe_tmp(ByVal sql_connection As Data.SqlClient.SqlConnection, _
						  ByVal sql_parameters(,) As Object, _
							  ByVal return_columns(,) As Object, _
							 Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim sql_command_str As String

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		' The parameters and return columns are ignored. This always yields the empty
		' ref_belmemex_probes schema and returns 0.
		sql_command_str = "SELECT * FROM ref_belmemex_probes where 1 = 2"

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		sql_da.Fill(return_dataset, "q_belmemex_probe_tmp")

		Return return_dataset.Tables("q_belmemex_probe_tmp").Rows.Count

	End Function

	''' <summary>
	''' Returns set-up rows with their engineering unit and nc type for global numeric data.
	''' BELMEMEX_G_TS_ID is the only special name, so any other entry, including a switch-like name,
	''' becomes a set-up column filter.
	''' </summary>
	Public Function q_belmemex_ts_data_by_belmemex_global(ByVal sql_connection As Data.SqlClient.SqlConnection, _
			ByVal sql_parameters(,) As Object, _
		 ByVal return_columns(,) As Object, _
		Optional ByVal return_dataset As Data.DataSet = Nothing) As Integer

		Dim i, j As Integer, sql_command_str, where_str As String

		sql_command_str = ""
		where_str = ""

		Dim sql_cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
		Dim sql_da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter

		For i = 0 To UBound(sql_parameters, 1) ' build WHERE         
			If sql_parameters(i, 1) <> "" Then
				' BELMEMEX_G_TS_ID filters the global data table. Every other name is taken as a
				' column of ref_BelmeMex_ts_setup.
				If UCase(RTrim(sql_parameters(i, 0))) = "BELMEMEX_G_TS_ID" Then
					where_str = where_str & "ts_belmemex_global_num_data." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
				Else
					where_str = where_str & "ref_BelmeMex_ts_setup." & ColumnIdentifier(sql_parameters(i, 0)) & "=@p" & i & " and "
				End If
				' Both branches share this step, so each kept row gets exactly one @p parameter
				' numbered by its row index.
				sql_cmd.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
			End If
		Next

		' DISTINCT folds together set-ups that have several data rows for the same global entry,
		' unless the return columns tell them apart.
		sql_command_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from eng_unit_type " _
								& "INNER JOIN ref_BelmeMex_ts_setup ON eng_unit_type.eu_db_site = ref_BelmeMex_ts_setup.eu_db_site AND      " _
											& "eng_unit_type.eu_db_id = ref_BelmeMex_ts_setup.eu_db_id AND eng_unit_type.eu_type_code =ref_BelmeMex_ts_setup.eu_type_code  " _
								& "INNER JOIN ts_belmemex_global_num_data ON ref_BelmeMex_ts_setup.ts_id= ts_belmemex_global_num_data.ts_id " _
								& "INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id "

		' ORDER BY is added in the same statement as WHERE. Results are sorted by ordering_seq
		' only when there is at least one criterion, and an unfiltered call returns them in no set
		' order.
		If where_str <> "" Then sql_command_str = sql_command_str & " where " & ClsUtil.removeLastAndORInString(where_str) & " order by ref_BelmeMex_ts_setup.ordering_seq"

		sql_cmd.CommandText = sql_command_str
		sql_cmd.Connection = sql_connection
		sql_da.SelectCommand = sql_cmd

		' Loads all rows into the named table. The count returned includes any rows already in
		' that table.
		sql_da.Fill(return_dataset, 0, 0, "q_belmemex_ts_data_by_belmemex_global")

		Return return_dataset.Tables("q_belmemex_ts_data_by_belmemex_global").Rows.Count

	End Function


End Class
End Namespace
