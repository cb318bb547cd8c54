Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

#Region "Parent/Child Test Views by Asset ID"
	''' <summary>
	''' Reads test locations that match all column filters and, when a test-type list is given, any
	''' one of its section and test-type pairs. Returns the number of rows in the filled table.
	''' </summary>
	Public Function q_belmemex_ts_test_locations_by_asset_id(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing, Optional test_type_list_dataset As DataSet = Nothing) As Integer
		'----------------------
		'USES: sql_connection as an open sql connection..
		' sql_parameters(,) a two dimensional array of the form.
		' {{"column_name", "value"}, ...}
		'RETURNS:
		' A dataset of x rows with the columns specified in return_columns(,) set to the
		' values that were pulled from a collection of rows from the test_locations table.
		'----------------------
		'parent-child display
		Dim count_only As Boolean
		Dim no_rows As Boolean
		Dim sql As String
		Dim where_clause As String = ""
		Dim select_clause As String
		Dim cmd As New SqlCommand
		Dim da As New SqlDataAdapter
		Dim i_col As Integer
		Dim l_par As String

		no_rows = False

		'cycle through the parameters array.
		For i_col = 0 To UBound(sql_parameters, 1)
			' A row whose value is empty or Nothing is skipped entirely, so it adds no filter and
			' turns no flag on.
			If sql_parameters(i_col, 1) <> "" Then
				l_par = UCase(RTrim(CStr(sql_parameters(i_col, 0))))
				Select Case l_par
					Case "COUNT_ONLY"
						' The flag is set only when the value compares equal to 1, as a number or
						' a numeric string; any other value leaves it off.
						If sql_parameters(i_col, 1) = 1 Then
							count_only = True
						End If
					Case "STRUCTURE_ONLY"
						If sql_parameters(i_col, 1) = 1 Then
							no_rows = True
						End If
					Case Else
						' The column name goes into the SQL text and only the value is bound.
						' Naming the parameter after the array row keeps each name unique.
						where_clause = where_clause & "ts_test_location" & "." & sql_parameters(i_col, 0) & " = @p" & i_col & " and "
						cmd.Parameters.AddWithValue("@p" & i_col, CStr(sql_parameters(i_col, 1)))
				End Select
			End If
		Next


        'build the test type information portion of the where clause
        If test_type_list_dataset IsNot Nothing Then
            ' Only the first table is read. An empty table adds no test-type condition.
            If test_type_list_dataset.Tables(0).Rows.Count > 0 Then
                ' Column filters come first, so their trailing " and " becomes the link to this
                ' group; with no column filters the clause starts with the group itself.
                where_clause &= " ("
                For r As Integer = 0 To test_type_list_dataset.Tables(0).Rows.Count - 1
                    With test_type_list_dataset.Tables(0).Rows(r)
                        ' Each dataset row adds one (section, test type) pair with its own
                        ' numbered parameters, so a location matches if it fits any one pair.
                        where_clause &= " (belmemex_as_sect_id=@tt_sect" & r & " and test_type_id =@tt_type" & r & ") "
                        cmd.Parameters.AddWithValue("@tt_sect" & r, .Item("ref_belmemex_as_sect_id"))
                        cmd.Parameters.AddWithValue("@tt_type" & r, .Item("test_type_id"))
                    End With
                    ' "or" goes only between pairs so the group closes cleanly.
                    If r < test_type_list_dataset.Tables(0).Rows.Count - 1 Then
                        where_clause &= " or "
                    End If
                Next
                where_clause &= ") "
            End If
        End If

        'build the select clause
        If no_rows = True Then
            select_clause = " * "
            ' Structure-only overrides count-only and every filter; 1=2 returns no rows, but the
            ' adapter still builds the table's columns.
            where_clause = " where 1=2"
        Else
            If count_only = True Then
                select_clause = " count(*) "
            Else
                select_clause = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            If where_clause <> "" Then
                ' With only column filters the clause ends in " and ", so it goes through
                ' removeLastAndORInString before " where " is added.
                where_clause = " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        sql = "Select " & select_clause & " FROM ts_test_location " & where_clause

        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        ' return_dataset must be passed even though it is Optional, because both Fill and the
        ' Tables lookup below need it. If the table already exists from an earlier call, the rows
        ' are added to it and counted here.
        da.Fill(return_dataset, "q_belmemex_ts_test_locations_by_asset_id")

        ' In count-only mode this is 1, the single row holding the count; the count itself is in
        ' that row's only column.
        q_belmemex_ts_test_locations_by_asset_id = return_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows.Count


    End Function
#End Region

    Public Function q_belmemex_search_np_params(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '----------------------
        'USES: sql_connection as an open sql connection..
        ' sql_parameters(,) a two dimensional array of the form.
        ' {{"column_name", "value"}, ...}
        'RETURNS:
        ' A dataset of x rows with the columns specified in return_columns(,) set to the
        ' values that were pulled from a collection of rows from the health level type table.
        '----------------------

        Dim i_col As Integer
        Dim count_only As Boolean
        Dim sql As String = ""
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter

        For i_col = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i_col, 1) <> "" Then
                Select Case UCase(RTrim(CStr(sql_parameters(i_col, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(i_col, 1) = 1 Then
                            count_only = True
                        End If
                End Select
            End If
        Next


        If count_only = True Then
            ' No ORDER BY here, because SQL Server rejects ordering by a column that is not in the
            ' aggregate query.
            sql = "Select count(*) FROM ref_BelmeMex_as_nc_type WHERE Is_np_search = 1  "
        Else
            sql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_as_nc_type WHERE Is_np_search = 1 ORDER BY np_ordering_seq "
        End If


        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        da.Fill(return_dataset, "q_belmemex_search_np_params")

        q_belmemex_search_np_params = return_dataset.Tables("q_belmemex_search_np_params").Rows.Count

    End Function

    Public Function q_belmemex_search_data_params(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '----------------------
        'USES: sql_connection as an open sql connection..
        ' sql_parameters(,) a two dimensional array of the form.
        ' {{"column_name", "value"}, ...}
        'RETURNS:
        ' A dataset of x rows with the columns specified in return_columns(,) set to the
        ' values that were pulled from a collection of rows from the health level type table.
        '----------------------

        Dim i_col As Integer
        Dim count_only As Boolean
        Dim sql As String
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter


        For i_col = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i_col, 1) <> "" Then
                Select Case UCase(RTrim(CStr(sql_parameters(i_col, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(i_col, 1) = 1 Then
                            count_only = True
                        End If
                End Select
            End If
        Next

        If count_only = True Then
            ' This counts the search-parameter table alone, without the joins or DISTINCT, so it
            ' need not equal the row count of the full query.
            sql = "Select count(*) FROM ref_BelmeMex_search_param "
        Else
            ' Each search parameter joins to every measurement location of its type, so DISTINCT
            ' collapses rows that repeat the selected columns.
            sql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_search_param INNER JOIN ref_BelmeMex_search_group ON ref_BelmeMex_search_param.search_group_id =ref_BelmeMex_search_group.search_group_id  INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_search_param.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id =ref_BelmeMex_meas_loc.belmemex_mloc_type_id  ORDER BY ref_BelmeMex_search_param.test_type_id, ref_BelmeMex_search_group.search_group_id, ref_BelmeMex_search_param.ordering_seq "
        End If


        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        da.Fill(return_dataset, "q_belmemex_search_data_params")

        q_belmemex_search_data_params = return_dataset.Tables("q_belmemex_search_data_params").Rows.Count


    End Function

    Public Function q_belmemex_search_condition_codes(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '----------------------
        'USES: sql_connection as an open sql connection..
        ' sql_parameters(,) a two dimensional array of the form.
        ' {{"column_name", "value"}, ...}
        'RETURNS:
        ' A dataset of x rows with the columns specified in return_columns(,) set to the
        ' values that were pulled from a collection of rows from the health level type table.
        '----------------------
        Dim sql_select_indices As String = ""
        Dim i_col As Integer
        Dim count_only As Boolean
        Dim sql As String
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter


        For i_col = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i_col, 1) <> "" Then
                Select Case UCase(RTrim(CStr(sql_parameters(i_col, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(i_col, 1) = 1 Then
                            count_only = True
                        End If
                    Case Else
                        sql_select_indices = sql_select_indices & "ref_BelmeMex_asset_type" & "." & sql_parameters(i_col, 0) & " = '" & sql_parameters(i_col, 1) & "' and "
                End Select
            End If
        Next


        If count_only = True Then
            ' The count uses the same color-code filter as the row query, so both agree on which
            ' codes exist.
            sql = "Select count(*) FROM health_level_type where lc_color_code is not null "
        Else
            sql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM health_level_type where lc_color_code is not null order by severity_rank"
        End If


        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        da.Fill(return_dataset, "q_belmemex_search_condition_codes")

        q_belmemex_search_condition_codes = return_dataset.Tables("q_belmemex_search_condition_codes").Rows.Count


    End Function

    Public Function q_belmemex_search_asset_type(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '----------------------
        'USES: sql_connection as an open sql connection..
        ' sql_parameters(,) a two dimensional array of the form.
        ' {{"column_name", "value"}, ...}
        'RETURNS:
        ' A dataset of x rows with the columns specified in return_columns(,) set to the
        ' values that were pulled from a collection of rows from the asset type table.
        '----------------------
        Dim sql_select_indices As String = ""
        Dim i_col As Integer
        Dim count_only As Boolean
        Dim sql As String
        Dim select_clause As String
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim order_clause As String


        For i_col = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i_col, 1) <> "" Then
                Select Case UCase(RTrim(CStr(sql_parameters(i_col, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(i_col, 1) = 1 Then
                            count_only = True
                        End If
                    Case Else
                        ' As above, the column name goes into the SQL text and the value is bound
                        ' as a numbered parameter.
                        sql_select_indices = sql_select_indices & "ref_BelmeMex_asset_type" & "." & sql_parameters(i_col, 0) & " = @p" & i_col & " and "
                        cmd.Parameters.AddWithValue("@p" & i_col, CStr(sql_parameters(i_col, 1)))
                End Select
            End If
        Next

        order_clause = ""
        If count_only = True Then
            select_clause = " count(*) "
        Else
            select_clause = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            ' Ordering is added only for row queries, since count(*) cannot be ordered by a
            ' column.
            order_clause = " ORDER BY belmemex_as_type_id"
        End If

        If sql_select_indices <> "" Then
            sql_select_indices = " where " & ClsUtil.removeLastAndORInString(sql_select_indices)
        End If

        sql = "SELECT " & select_clause & " FROM ref_BelmeMex_asset_type " & sql_select_indices & " " & order_clause

        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        da.Fill(return_dataset, "q_belmemex_search_asset_type")

        q_belmemex_search_asset_type = return_dataset.Tables("q_belmemex_search_asset_type").Rows.Count

    End Function

    Public Function q_belmemex_search_test_type(ByVal sql_connection As System.Data.SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '----------------------
        'USES: sql_connection as an open sql connection..
        ' sql_parameters(,) a two dimensional array of the form.
        ' {{"column_name", "value"}, ...}
        'RETURNS:
        ' A dataset of x rows with the columns specified in return_columns(,) set to the
        ' values that were pulled from a collection of rows from the asset type table.
        '----------------------
        Dim sql_select_indices As String = ""
        Dim i_col As Integer
        Dim count_only As Boolean
        Dim sql As String
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter


        For i_col = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i_col, 1) <> "" Then
                Select Case UCase(RTrim(CStr(sql_parameters(i_col, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(i_col, 1) = 1 Then
                            count_only = True
                        End If
                    Case Else
                        sql_select_indices = sql_select_indices & "ref_BelmeMex_sect_test_type" & "." & sql_parameters(i_col, 0) & " = @p" & i_col & " and "
                        cmd.Parameters.AddWithValue("@p" & i_col, CStr(sql_parameters(i_col, 1)))
                End Select
            End If
        Next


        If sql_select_indices <> "" Then
            sql_select_indices = " where " & ClsUtil.removeLastAndORInString(sql_select_indices)
        End If

        If count_only = True Then
            ' The count covers the link table alone, without the joins, so it need not equal the
            ' row count of the full query.
            sql = "Select count(*) FROM ref_BelmeMex_sect_test_type" & sql_select_indices
        Else
            ' Inner joins drop any section/test-type link that has no match in one of the joined
            ' tables.
            sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_as_sect_type INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_sect_test_type.test_type_id = ref_BelmeMex_test_type.test_type_id INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" & sql_select_indices & " ORDER BY ref_BelmeMex_as_sect_type.belmemex_as_type_id, ref_BelmeMex_as_sect_type.belmemex_as_sect_id, ref_BelmeMex_sect_test_type.test_type_id"
        End If

        cmd.CommandText = sql
        cmd.Connection = sql_connection

        da.SelectCommand = cmd

        da.Fill(return_dataset, "q_belmemex_search_test_type")

        q_belmemex_search_test_type = return_dataset.Tables("q_belmemex_search_test_type").Rows.Count

    End Function

End Class
End Namespace
