' Builds SQL Server select queries over the EAM, asset, segment, channel, test event and task
' tables, with one public method per query. Each method takes a parameter array with the key in
' column 0 and the value in column 1, a column list, and a DataSet to fill. Each method walks the
' parameter rows, turns known keys into fixed filter clauses and any other key into an equality
' test on its main table, then adds a select list or count(*) and a fixed join chain. With
' COUNT_ONLY the text runs as a count and that number is returned; otherwise a SqlDataAdapter
' fills a table of the DataSet and that table's row count is returned. The two shared helpers
' quote column names and value lists for the string-built queries, while the last two methods pass
' values as command parameters instead.
Namespace PDL
Partial Public Class clsDBEACQrys
	''' <summary>
	''' Brackets a caller-supplied key for use as a column name: it trims the key and doubles any
	''' closing bracket, so "site]x" becomes "[site]]x]" and the name cannot close the brackets
	''' early.
	''' </summary>
	Private Shared Function QuoteColumnName(ByVal name As Object) As String
		Return "[" & Replace(Trim(CStr(name)), "]", "]]") & "]"
	End Function
	''' <summary>
	''' Turns a comma-separated list into an IN-list of quoted literals. Each item is trimmed and
	''' empty items are dropped. An item already wrapped in single quotes is unwrapped and its
	''' doubled quotes are undone, then every quote is doubled and the item is rewrapped, so quoted
	''' input is not escaped twice. Example: "a, 'o''k'" gives "'a','o''k'". A list with no
	''' non-empty items yields an empty string.
	''' </summary>
	Private Shared Function QuoteValueList(ByVal list As Object) As String
		Dim items As New System.Collections.Generic.List(Of String)
		For Each item As String In Split(CStr(ClsUtil.removeLastComma(list)), ",")
			Dim value As String = Trim(item)
			If value = "" Then Continue For
			If Len(value) >= 2 AndAlso Left(value, 1) = "'" AndAlso Right(value, 1) = "'" Then
				value = Replace(Mid(value, 2, Len(value) - 2), "''", "'")
			End If
			items.Add("'" & Replace(value, "'", "''") & "'")
		Next
		Return String.Join(",", items)
	End Function
	''' <summary>
	''' Lists the assets placed on the segments of EAMs, starting from eam. Keys are COUNT_ONLY,
	''' STRUCTURE_ONLY and ASSET_UUID_LIST; any other key filters an eam_on_segment column. It
	''' returns the count or the filled table's row count, and return_dataset must be given unless
	''' COUNT_ONLY is set.
	''' </summary>
	Public Function q_belmemex_asset_on_eam(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
		'fills return_dataset
		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		Dim structure_only_tmp As Boolean
		structure_only_tmp = False
		count_only = False
		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter
		' sql_parameters is read as rows of key and value. A row whose value is empty is skipped
		' entirely, so that key adds no clause and sets no flag.
		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						' Only a value equal to 1, numeric or "1", turns the flag on; the
						' late-bound comparison converts the value to a number.
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "STRUCTURE_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							structure_only_tmp = True
						End If
					Case "ASSET_UUID_LIST"
						' Example: ASSET_UUID_LIST "u1,u2" adds "asset_on_segment.asset_uuid in
						' ('u1','u2') and ".
						where_str = where_str & "asset_on_segment.asset_uuid in (" & QuoteValueList(sql_parameters(ind, 1)) & ") and "
					Case Else
						' The key becomes a bracketed column of eam_on_segment and the value a
						' quoted literal with its quotes doubled. Example: key segment_UUID with
						' value s1 gives "eam_on_segment.[segment_UUID] = 's1' and ".
						where_str = where_str & "eam_on_segment." & QuoteColumnName(sql_parameters(ind, 0)) & " = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		' The select list is chosen only after the loop, since COUNT_ONLY may come after the
		' filter keys in the array.
		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		' The left joins keep every eam row, so an EAM without segments, or a segment without
		' assets, still appears with null asset columns. An EAM on several segments, or a segment
		' with several assets or channel rows, repeats once per combination.
		sql_str = sql_str & " from eam left join eam_on_segment on eam.UUID = eam_on_segment.eam_UUID left join channel_on_segment on eam_on_segment.segment_UUID = channel_on_segment.segment_UUID left join asset_on_segment on eam_on_segment.segment_UUID = asset_on_segment.segment_UUID left join asset on asset.UUID=asset_on_segment.asset_UUID left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code = ref_BelmeMex_asset_type.as_type_code left join segment_on_site on eam_on_segment.segment_UUID= segment_on_site.segment_UUID "
		' STRUCTURE_ONLY wins over all filters: "where 1 = 2" returns no rows, but Fill still
		' creates the table with its columns, so callers get an empty schema.
		If structure_only_tmp = True Then
			sql_str = sql_str & " where 1 = 2"
		ElseIf where_str <> "" Then
			' Every clause ends in "and ", so the string goes through
			' ClsUtil.removeLastAndORInString before it follows "where".
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		' Counting returns here, before "order by" is added, because SQL Server rejects an ORDER
		' BY on a non-aggregated column in a count(*) query.
		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		sql_str = sql_str & " order by segment_on_site.site_code asc  "

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd

		' Fill adds the rows to the table named after the method and creates that table if it is
		' missing. Fill also opens and closes the connection itself when it is closed.
		dra.Fill(return_dataset, "q_belmemex_asset_on_eam")

		' The count covers the whole table, so rows already in it from an earlier fill into the
		' same DataSet are included.
		Return return_dataset.Tables("q_belmemex_asset_on_eam").Rows.Count
	End Function
	''' <summary>
	''' Mirrors q_belmemex_asset_on_eam but starts from asset, so every asset appears even with no
	''' segment or EAM. It also joins segment and accepts EXCLUDE_NULL.
	''' </summary>
	Public Function q_belmemex_eam_on_asset(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
		'fills return_dataset
		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		Dim structure_only_tmp As Boolean
		structure_only_tmp = False
		count_only = False
		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "STRUCTURE_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							structure_only_tmp = True
						End If
					' EXCLUDE_NULL 1 keeps only rows whose segment has an EAM; without it, assets
					' with no EAM come back with null eam columns.
					Case "EXCLUDE_NULL"
						If sql_parameters(ind, 1) = 1 Then
							where_str = where_str & "eam.UUID is not null and "
						End If
					Case "ASSET_UUID_LIST"
						where_str = where_str & "asset_on_segment.asset_uuid in (" & QuoteValueList(sql_parameters(ind, 1)) & ") and "
					Case Else
						where_str = where_str & "eam_on_segment." & QuoteColumnName(sql_parameters(ind, 0)) & " = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		sql_str = sql_str & " from asset left join asset_on_segment on asset.UUID = asset_on_segment.asset_UUID left join eam_on_segment on asset_on_segment.segment_UUID = eam_on_segment.segment_UUID left join eam on eam.UUID=eam_on_segment.eam_UUID left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code = ref_BelmeMex_asset_type.as_type_code left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID left join segment on segment.segment_UUID=asset_on_segment.segment_UUID "
		If structure_only_tmp = True Then
			sql_str = sql_str & " where 1 = 2"
		ElseIf where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		sql_str = sql_str & " order by segment_on_site.site_code asc  "

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd

		dra.Fill(return_dataset, "q_belmemex_eam_on_asset")

		Return return_dataset.Tables("q_belmemex_eam_on_asset").Rows.Count
	End Function
	''' <summary>
	''' Returns test events whose UUID no row of eac_task_queue refers to. Keys are COUNT_ONLY,
	''' MINIMUM_GMT_EVENT and MAXIMUM_GMT_EVENT. This query has no STRUCTURE_ONLY case, so that key
	''' would filter a column of that name.
	''' </summary>
	Public Function q_belmemex_test_event_not_in_task(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		count_only = False

		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					' The two bounds form a half-open range, minimum inclusive and maximum
					' exclusive, so adjacent ranges such as [A,B) and [B,C) never both include an
					' event stamped exactly B.
					Case "MINIMUM_GMT_EVENT"
						where_str = where_str & "BelmeMex_test_event.gmt_event >='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "MAXIMUM_GMT_EVENT"
						where_str = where_str & "BelmeMex_test_event.gmt_event <'" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case Else
						where_str = where_str & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(ind, 0)) & " = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		' The subquery drops null test_event_uuid values because NOT IN against a set holding a
		' null matches no row, which would hide every event.
		sql_str = sql_str & " from BelmeMex_test_event where UUID not in (select test_event_uuid as UUID from eac_task_queue where test_event_uuid is not null) "
		' The base text already has a where clause, so the filters are joined with "and" rather
		' than a second "where".
		If where_str <> "" Then
			sql_str = sql_str & " and " & ClsUtil.removeLastAndORInString(where_str)
		End If

		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd

		' The table name differs from the method name, so callers read it as q_belmemex_test_event.
		dra.Fill(return_dataset, "q_belmemex_test_event")

		Return return_dataset.Tables("q_belmemex_test_event").Rows.Count
	End Function
	''' <summary>
	''' Returns EAMs on an EAC with their segments, sites and channels, starting from eam_on_eac.
	''' EAC_UUID and SEGMENT_UUID map to fixed columns, and other keys filter eam_on_eac columns.
	''' There is no STRUCTURE_ONLY case here.
	''' </summary>
	Public Function q_belmemex_eac_eam_on_segment(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		count_only = False

		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "EAC_UUID"
						where_str = where_str & "eam_on_eac.eac_uuid ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "SEGMENT_UUID"
						where_str = where_str & "eam_on_segment.segment_uuid ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case Else
						where_str = where_str & "eam_on_eac." & QuoteColumnName(sql_parameters(ind, 0)) & " ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		sql_str = sql_str & " from eam_on_eac left join eam_on_segment on eam_on_eac.eam_UUID= eam_on_segment.eam_UUID left join segment on segment.segment_UUID= eam_on_segment.segment_UUID left join segment_on_site on segment_on_site.segment_UUID= eam_on_segment.segment_UUID left join channel_on_segment on channel_on_segment.segment_UUID= eam_on_segment.segment_UUID left join channel on channel.UUID=channel_on_segment.channel_UUID "
		If where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		' Rows come with the newest gmt_last_updated first.
		sql_str = sql_str & " order by  gmt_last_updated desc  "

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd
		dra.Fill(return_dataset, "q_belmemex_eac_eam_on_segment")

		Return return_dataset.Tables("q_belmemex_eac_eam_on_segment").Rows.Count
	End Function
	''' <summary>
	''' Reads eac_task_package alone. Every key other than COUNT_ONLY and STRUCTURE_ONLY filters one
	''' of its columns, and no order by is added, so rows come in no set order.
	''' </summary>
	Public Function q_belmemex_eac_task_package(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
		'fills return_dataset
		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		Dim structure_only_tmp As Boolean
		structure_only_tmp = False
		count_only = False
		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "STRUCTURE_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							structure_only_tmp = True
						End If
					Case Else
						where_str = where_str & "eac_task_package." & QuoteColumnName(sql_parameters(ind, 0)) & " ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		sql_str = sql_str & " from eac_task_package "
		If structure_only_tmp = True Then
			sql_str = sql_str & " where 1 = 2"
		ElseIf where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd

		dra.Fill(return_dataset, "q_belmemex_eac_task_package")

		Return return_dataset.Tables("q_belmemex_eac_task_package").Rows.Count
	End Function
	''' <summary>
	''' Matches asset configuration defaults to channels by application type and asset assignment,
	''' limited to EAMs with the same multi_mode. EAM_UUID, SEGMENT_UUID and BELMEMEX_AS_TYPE_ID
	''' filter fixed columns.
	''' </summary>
	Public Function q_belmemex_channel_asset_assignment(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		count_only = False

		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "EAM_UUID"
						where_str = where_str & "eam.uuid ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "SEGMENT_UUID"
						where_str = where_str & "channel_on_segment.segment_uuid ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "BELMEMEX_AS_TYPE_ID"
						where_str = where_str & "ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case Else
						' Unlisted keys filter on ref_belmemex_scm_config_defaults columns.
						where_str = where_str & "ref_belmemex_scm_config_defaults." & QuoteColumnName(sql_parameters(ind, 0)) & " ='" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			' Distinct collapses the repeats the joins make, such as one config row matched by
			' several EAMs of the same multi_mode. The count(*) above has no distinct, so the
			' count can exceed the number of rows a fill returns.
			sql_str = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		' The inner join on eam drops any row where the left join found no config default, or
		' whose multi_mode no EAM has, since a null never equals a value. A channel_on_segment row
		' must match both the channel and the asset_assignment.
		sql_str = sql_str & "  from ref_belmemex_scm_asset_config_defaults left join ref_belmemex_scm_config_defaults on ref_belmemex_scm_asset_config_defaults.application_type =ref_belmemex_scm_config_defaults.application_type inner join eam on eam.multi_mode=ref_belmemex_scm_config_defaults.multi_mode  left join channel on ref_belmemex_scm_config_defaults.asset_assignment=channel.asset_assignment  left join channel_on_segment on channel_on_segment.channel_UUID = channel.UUID  and  ref_belmemex_scm_config_defaults.asset_assignment=channel_on_segment.asset_assignment  left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.belmemex_as_type_id = ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id  left join segment_on_site on channel_on_segment.segment_UUID = segment_on_site.segment_UUID "
		If where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		sql_str = sql_str & " order by  gmt_last_updated desc  "

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd
		dra.Fill(return_dataset, "q_belmemex_channel_asset_assignment")

		Return return_dataset.Tables("q_belmemex_channel_asset_assignment").Rows.Count
	End Function
	''' <summary>
	''' Returns channels with the segments they are on and the assets and EAMs on those segments.
	''' CHANNEL_UUID, EAM_UUID and ASSET_UUID filter fixed columns, and other keys filter channel
	''' columns.
	''' </summary>
	Public Function q_belmemex_channel(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

		Dim count_only As Boolean
		Dim sql_str As String
		Dim where_str As String
		Dim ind As Integer
		Dim structure_only_tmp As Boolean
		structure_only_tmp = False

		count_only = False

		where_str = ""
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter

		For ind = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							count_only = True
						End If
					Case "STRUCTURE_ONLY"
						If sql_parameters(ind, 1) = 1 Then
							structure_only_tmp = True
						End If
					Case "CHANNEL_UUID"
						where_str = where_str & "channel.uuid = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "EAM_UUID"
						where_str = where_str & "eam_on_segment.eam_uuid = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case "ASSET_UUID"
						where_str = where_str & "asset_on_segment.asset_uuid = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
					Case Else
						where_str = where_str & "channel." & QuoteColumnName(sql_parameters(ind, 0)) & " = '" & Replace(CStr(sql_parameters(ind, 1)), "'", "''") & "' and "
				End Select
			End If
		Next ind

		If count_only = True Then
			sql_str = "Select count(*) "
		Else
			sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
		End If

		' segment_on_site is joined through eam_on_segment, so a segment without an eam_on_segment
		' row gets null site columns.
		sql_str = sql_str & " from channel left join channel_on_segment on channel.UUID=channel_on_segment.channel_UUID left join asset_on_segment on asset_on_segment.segment_uuid=channel_on_segment.segment_uuid left join eam_on_segment on eam_on_segment.segment_uuid=channel_on_segment.segment_uuid left join segment_on_site on eam_on_segment.segment_uuid=segment_on_site.segment_uuid "
		If structure_only_tmp = True Then
			sql_str = sql_str & " where 1 = 2"
		ElseIf where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If
		If count_only = True Then
			Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
		End If

		' Sorting by channel.UUID keeps the rows of one channel together, one row per combination
		' of segment, asset and EAM.
		sql_str = sql_str & " order by channel.UUID asc  "

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		dra.SelectCommand = cmd
		dra.Fill(return_dataset, "q_belmemex_channel")

		Return return_dataset.Tables("q_belmemex_channel").Rows.Count
	End Function
	''' <summary>
	''' The segments an EAM is linked to, with the channel assignments on each (getEAMAssignments): one row
	''' per channel placement on each of its segments, or one row with no segment when it has none. The EAM
	''' window reads segment_uuid (a link stops a mode change), the segment window multi_mode and
	''' channel_on_seg_asset_assignment. EAM_UUID and CHANNEL_UUID filter; COUNT_ONLY as in the other queries.
	''' </summary>
	Public Function q_belmemex_eam_assignments(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter
		Dim count_only As Boolean = False
		Dim where_str As String = ""

		For ind As Integer = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then count_only = True
					Case "EAM_UUID"
						' Values go in as command parameters rather than into the text, so no
						' quote doubling is needed. A key given twice would add the same parameter
						' name twice, so each key should appear once. Keys other than COUNT_ONLY,
						' EAM_UUID and CHANNEL_UUID add nothing.
						where_str = where_str & "eam.UUID = @eam_uuid and "
						cmd.Parameters.AddWithValue("@eam_uuid", CStr(sql_parameters(ind, 1)))
					Case "CHANNEL_UUID"
						where_str = where_str & "channel_on_segment.channel_UUID = @channel_uuid and "
						cmd.Parameters.AddWithValue("@channel_uuid", CStr(sql_parameters(ind, 1)))
				End Select
			End If
		Next ind

		Dim sql_str As String = If(count_only, "Select count(*) ", "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, ""))
		sql_str = sql_str & " from eam left join eam_on_segment on eam_on_segment.eam_uuid = eam.UUID left join channel_on_segment on channel_on_segment.segment_UUID = eam_on_segment.segment_UUID "
		If where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		' Text and connection are set before the count branch because ExecuteScalar runs the
		' command directly; unlike Fill, it needs sql_connection to be open already.
		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		If count_only Then
			Return CInt(cmd.ExecuteScalar())
		End If
		dra.SelectCommand = cmd
		dra.Fill(return_dataset, "q_belmemex_eam_assignments")

		Return return_dataset.Tables("q_belmemex_eam_assignments").Rows.Count
	End Function
	''' <summary>
	''' The EAMs linked to assets through the segments the assets stand on (getEAMLinkedToAssets).
	''' ASSET_UUID_LIST is a comma-separated list of asset keys (quoted or not); EXCLUDE_NULL 1 leaves out
	''' the assets with no EAM. COUNT_ONLY answers the number of assets, as the warning settings window
	''' counts the selected assets that have an EAM.
	''' </summary>
	Public Function q_belmemex_eam_linked_to_assets(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
		Dim cmd As New SqlClient.SqlCommand
		Dim dra As New SqlClient.SqlDataAdapter
		Dim count_only As Boolean = False
		Dim where_str As String = ""

		For ind As Integer = 0 To UBound(sql_parameters, 1)
			If sql_parameters(ind, 1) <> "" Then
				Select Case UCase(RTrim(sql_parameters(ind, 0)))
					Case "COUNT_ONLY"
						If sql_parameters(ind, 1) = 1 Then count_only = True
					Case "EXCLUDE_NULL"
						If sql_parameters(ind, 1) = 1 Then where_str = where_str & "eam_on_segment.eam_uuid is not null and "
					Case "ASSET_UUID_LIST"
						' Builds one named parameter per asset key: @asset0, @asset1 and so on.
						' Outer single quotes are stripped before the empty test, so '' is skipped
						' too. Inner quotes are kept as they are, since the value never enters the
						' text. Example: "'a1', a2," gives @asset0 = a1, @asset1 = a2 and "in
						' (@asset0,@asset1)".
						Dim names As New System.Collections.Generic.List(Of String)
						For Each item As String In Split(CStr(sql_parameters(ind, 1)), ",")
							Dim value As String = Trim(item)
							If Len(value) >= 2 AndAlso Left(value, 1) = "'" AndAlso Right(value, 1) = "'" Then value = Mid(value, 2, Len(value) - 2)
							If value = "" Then Continue For
							names.Add("@asset" & names.Count)
							cmd.Parameters.AddWithValue(names(names.Count - 1), value)
						Next
						' With no usable key, no clause is added, so the query spans all assets
						' rather than none.
						If names.Count > 0 Then where_str = where_str & "asset_on_segment.asset_UUID in (" & String.Join(",", names) & ") and "
				End Select
			End If
		Next ind

		' The count counts distinct assets, not rows, so an asset on several segments or with
		' several EAMs counts once. The fill path applies select distinct to the chosen columns
		' instead.
		Dim sql_str As String = If(count_only, "Select count(distinct asset_on_segment.asset_UUID) ", "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, ""))
		' Starting from asset_on_segment means only assets placed on a segment appear. An asset
		' whose segment has no EAM gets null eam columns, which EXCLUDE_NULL removes.
		sql_str = sql_str & " from asset_on_segment left join eam_on_segment on eam_on_segment.segment_UUID = asset_on_segment.segment_UUID left join eam on eam.UUID = eam_on_segment.eam_uuid "
		If where_str <> "" Then
			sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_str)
		End If

		cmd.CommandText = sql_str
		cmd.Connection = sql_connection
		If count_only Then
			Return CInt(cmd.ExecuteScalar())
		End If
		dra.SelectCommand = cmd
		dra.Fill(return_dataset, "q_belmemex_eam_linked_to_assets")

		Return return_dataset.Tables("q_belmemex_eam_linked_to_assets").Rows.Count
	End Function
End Class
End Namespace
