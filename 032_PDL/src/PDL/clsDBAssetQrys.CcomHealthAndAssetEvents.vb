' Builds parameterized SELECT queries over asset health, asset-on-segment, asset event and
' measurement-location reference tables, runs them through a SqlDataAdapter into the caller's
' DataSet, and returns the row count of the filled table. Each function reads a two-column
' parameter array, where column 0 is a filter name and column 1 its value. A non-empty value
' becomes a SqlParameter named @p plus the row index. Recognised names map to fixed predicates;
' any other name becomes an equality test on a quoted column of the function's main table. The
' select list comes from _clsDBGlobs.BuildSelectColumns, and ClsUtil.removeLastAndORInString trims
' the trailing " and " before each where clause is attached.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBAssetQrys



    ''' <summary>
    ''' Returns health assessments per asset, each ranked newest first. Unless a time bound is
    ''' given, it also returns one placeholder row for each asset that has no health record at all.
    ''' </summary>
    Public Function q_ccom_asset_health(ByVal sql_connection As SqlConnection, _
                                        ByVal sql_parameters(,) As Object, _
                                        ByVal return_columns(,) As Object, _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query As String
        ' where_join filters the outer query, which joins asset_on_segment to the ranked health
        ' rows.
        Dim where_join As String = ""
        Dim sql_select As String
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim count_only As Boolean = False

        ' Filters only the union branch, the part that lists assets with no health record.
        Dim where_join_outer As String = ""
        ' Cleared by MIN_GMT or MAX_GMT, which drops the union branch, because unassessed assets
        ' have no assessment time to compare.
        Dim include_latest_sect_health As Boolean = True

        ' Applied inside the derived table, before ROW_NUMBER, so ranking only counts assessments
        ' that pass these filters.
        Dim outer_where_join As String = ""


        'pack the parameters together for the "where" sql statement

        For i = 0 To UBound(sql_parameters)
            ' Rows with an empty value are skipped entirely. Using the row index in the name keeps
            ' each parameter unique, e.g. row 3 gives @p3, and one parameter can be referenced by
            ' several predicates.
            If sql_parameters(i, 1) <> "" Then
                sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "SITE_CODE"
                        where_join &= "segment_on_site.site_code=@p" & i & " and "
                        where_join_outer &= "segment_on_site.site_code=@p" & i & " and "

                    Case "SITE_UUID"
                        where_join &= "site.UUID=@p" & i & " and "
                        where_join_outer &= "site.UUID=@p" & i & " and "


                    ' The asset filter goes into all three clauses, so the outer rows, the union
                    ' rows and the ranked subset all cover the same asset.
                    Case "ASSET_UUID"
                        where_join &= "asset_health.asset_UUID=@p" & i & " and "
                        where_join_outer &= "asset.UUID=@p" & i & " and "
                        outer_where_join &= "asset_health.asset_UUID=@p" & i & " and "


                    Case "USER_ASSET_ID"
                        where_join &= "asset.lc_user_as_tag=@p" & i & " and "
                        where_join_outer &= "asset.lc_user_as_tag=@p" & i & " and "


                    ' Time bounds go both inside the derived table and in the outer query, so
                    ' RowNumber 1 is the newest assessment within the window.
                    Case "MIN_GMT"
                        where_join &= "gmt_assessment>=@p" & i & " and "
                        outer_where_join &= "gmt_assessment>=@p" & i & " and "
                        include_latest_sect_health = False


                    Case "MAX_GMT"
                        where_join &= "gmt_assessment<=@p" & i & " and "
                        outer_where_join &= "gmt_assessment<=@p" & i & " and "
                        include_latest_sect_health = False
                    ' RowNumber is 1 for the newest assessment of each asset. A value of 3 keeps
                    ' ranks 1 to 3 per asset, while 0 adds no upper bound. Outer rows with no
                    ' matched health record have a NULL RowNumber, so the >=0 test drops them. A
                    ' non-numeric value makes CInt throw.
                    Case "LAST_N_DATA"
                        where_join &= "rowNumber>=0 and "
                        If CInt(sql_parameters(i, 1)) > 0 Then
                            where_join &= " rowNumber<=@p" & i & " and "
                        End If

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else
                        ' Any other name is compared to the same-named column of the ranked
                        ' asset_health rows.
                        where_join &= "asset_health." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                End Select

            End If
        Next

        'Build the "outside of inner join" Select string
        sql_select = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        'Build the inner join Select string
        ' first we need to remove the health_level_type columns for the select inner join
        ' declare variables 
        Dim healthLevelUUIDAdrPos As Integer
        ' The inner select has to omit the health_level_type columns, because the derived table
        ' reads only from asset_health.
        Dim tempVal As Integer

        Dim select_inner As String
        'the health_level_type columns are at the end of the string
        healthLevelUUIDAdrPos = sql_select.IndexOf("health_level_type")
        ' BuildSelectColumns must emit "health_level_type" somewhere, or IndexOf returns -1 and
        ' Remove throws. For example, if the text has 100 characters and the match starts at 80,
        ' tempVal is 20 and characters 80 to 99 are cut.
        tempVal = sql_select.Length - healthLevelUUIDAdrPos

        'cut everything from the health_level_type columns to the end
        select_inner = sql_select.Remove(healthLevelUUIDAdrPos, tempVal).Trim

        'if there is still a last character it should be a comma
        If select_inner.EndsWith(",") Then
            'remove the comma
            select_inner = select_inner.Remove(select_inner.Length - 1, 1)
            ' Inside the derived table asset_health is the only source, so columns qualified with
            ' asset_on_segment are requalified to it.
            select_inner = select_inner.Replace("asset_on_segment", "asset_health")
        End If

        If outer_where_join <> "" Then
            ' This becomes the where clause of the derived table.
            outer_where_join = " where " & ClsUtil.removeLastAndORInString(outer_where_join)
        End If


        'build the sql query

        sql_query = "SELECT " & sql_select & " FROM " & _
                    " asset_on_segment left join " & _
                    "(SELECT " & select_inner & ", " & _
                    "ROW_NUMBER() OVER (PARTITION BY asset_UUID ORDER BY gmt_assessment desc) AS RowNumber " & _
                    "FROM asset_health " & outer_where_join & ") " & _
                    "AS asset_health on asset_health.asset_UUID = asset_on_segment.asset_UUID " & _
                    "left join health_level_type on asset_health.health_level_UUID = health_level_type.UUID " & _
                    "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
                    "left join site on segment_on_site.site_code=site.site_code  " & _
                    "left join asset on asset_health.asset_UUID = asset.UUID "

        ' These filters test joined columns. A NULL left by a failed left join fails any equality,
        ' so filtering removes assets without matching health rows from this branch.
        If Not (where_join = "") Then
            sql_query &= " where " & ClsUtil.removeLastAndORInString(where_join)
        End If


        ' The union branch lists 17 fixed columns, with nulls for the health fields. UNION
        ' requires the first SELECT to have the same number of columns with compatible types, so
        ' return_columns must match this list in order. UNION also removes duplicate rows, and the
        ' trailing order by sorts the combined result.
        If include_latest_sect_health = True Then

            If where_join_outer <> "" Then
                ' Prefixed with " and " because it extends the NOT IN condition rather than
                ' starting a clause.
                where_join_outer = " and " & ClsUtil.removeLastAndORInString(where_join_outer)
            End If
            'add union request and add the asset without diagnostic
            sql_query &= " union SELECT null as 'UUID', null as 'gmt_assessment', null as 'gmt_created',  null as 'by_agent_site', null as 'by_agent_uuid', null as 'health_level_UUID', asset_on_segment.gmt_last_updated as 'gmt_last_updated', asset_on_segment.last_upd_db_site as 'last_upd_db_site', asset_on_segment.last_upd_db_id as 'last_upd_db_id', asset_on_segment.rstat_type_code as 'rstat_type_code', asset_on_segment.lc_IsPending as 'lc_IsPending', asset_on_segment.asset_UUID AS asset_UUID, null as 'health_level_type_UUID', null as 'health_level_type_short_name', null as 'health_scale',  asset.lc_user_as_tag AS asset_lc_user_as_tag, asset.user_tag_ident AS asset_user_tag_ident FROM asset_on_segment " & _
            " left join segment_on_site on asset_on_segment.segment_UUID = segment_on_site.segment_UUID" & _
            " left join site on segment_on_site.site_code=site.site_code " & _
            " left join asset on asset_on_segment.asset_UUID = asset.UUID" & _
            " where asset_on_segment.asset_UUID not in (select asset_UUID from asset_health) " & _
            " " & where_join_outer & " order by asset_UUID asc"

        End If

        ' Fill opens a closed connection and closes it afterwards, so the caller may pass either
        ' state.
        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_command
        sql_dataadapter.Fill(return_dataset, "asset_health")


        ' The count is read from the table named in Fill, which holds both branches of the union.
        Return return_dataset.Tables("asset_health").Rows.Count

    End Function

    ''' <summary>
    ''' Returns asset_on_segment rows joined to their segment's site. SEGMENT_SITE filters on site
    ''' code, and every other name is an equality test on an asset_on_segment column.
    ''' </summary>
    Public Function q_belmemex_asset_on_segment(ByVal sql_connection As SqlConnection, _
                                     ByVal sql_parameters(,) As Object, _
                                     ByVal return_columns(,) As Object, _
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query As String, sql_where As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim count_only As Boolean = False

        'pack the parameters together for the "where" sql statement

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "SEGMENT_SITE"
                        sql_where &= "segment_on_site.site_code = @p" & i & " and "
                    Case Else
                        sql_where &= "asset_on_segment." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "

                End Select

            End If
        Next

        ' The left join keeps segments with no site link, but a SEGMENT_SITE filter removes them,
        ' because their NULL site_code never equals the parameter.
        sql_query = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " & _
                        " asset_on_segment left join segment_on_site on " & _
                        "asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        If Not (sql_where = "") Then
            sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If

        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_command
        sql_dataadapter.Fill(return_dataset, "asset_on_segment")


        Return return_dataset.Tables("asset_on_segment").Rows.Count

    End Function

    ''' <summary>
    ''' Returns asset_event rows filtered by column equality. GET_LAST_EVENT narrows the result to
    ''' the newest event, and STRUCTURE_ONLY returns just the column layout.
    ''' </summary>
    Public Function q_belmemex_asset_event_list(ByVal sql_connection As SqlConnection, _
                                     ByVal sql_parameters(,) As Object, _
                                     ByVal return_columns(,) As Object, _
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query As String = "SELECT "
        Dim sql_where As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim count_only As Boolean = False
        Dim only_structure As Boolean = False
        Dim where_order As String = ""


        'pack the parameters together for the "where" sql statement
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True

                    Case "GET_LAST_EVENT"
                        ' Together with the descending order, this returns the single newest
                        ' event by gmt_created.
                        If sql_parameters(i, 1) = 1 Then
                            ' This text lands directly after "SELECT ", before the column list,
                            ' which is appended only after the loop ends.
                            sql_query &= " top 1 "
                            where_order = " order by gmt_created desc"
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then only_structure = True

                    Case Else
                        sql_where &= "asset_event." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                End Select

            End If
        Next

        'Force only the structure to be returned
        sql_query &= _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " & " asset_event "

        ' 1=2 matches no rows, but Fill still creates the table with its columns, so callers get
        ' the schema only. Column filters are ignored, although their parameters remain on the
        ' command.
        If only_structure Then
            sql_query &= " where 1=2 "
        Else
            If Not (sql_where = "") Then
                sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
            End If
        End If


        'Add the order by if needed
        sql_query &= " " & where_order

        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_command
        ' The result table is named after the function, and the return count reads that same name.
        sql_dataadapter.Fill(return_dataset, "q_belmemex_asset_event_list")


        Return return_dataset.Tables("q_belmemex_asset_event_list").Rows.Count

    End Function


    ''' <summary>
    ''' Lists reference measurement locations joined to their asset section type and measurement
    ''' location type. Filters apply to columns of ref_BelmeMex_as_sect_type.
    ''' </summary>
    Public Function q_belmemex_meas_location_by_asset_type(ByVal sql_connection As SqlConnection, _
                                 ByVal sql_parameters(,) As Object, _
                                 ByVal return_columns(,) As Object, _
                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query As String = ""
        Dim sql_where As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim count_only As Boolean = False
        Dim only_structure As Boolean = False


        'pack the parameters together for the "where" sql statement
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then only_structure = True

                    Case Else
                        sql_where &= "ref_BelmeMex_as_sect_type." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "


                End Select

            End If
        Next

        ' Inner join the ref_belmemex table to get the asset_on_segment_type info
        sql_query = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " & _
                    " ref_BelmeMex_meas_loc " & _
                    " INNER JOIN ref_BelmeMex_as_sect_type" & _
                    " ON ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id " & _
                    " INNER JOIN meas_loc_type" & _
                    " ON ref_BelmeMex_meas_loc.ml_db_site = meas_loc_type.ml_db_site AND" & _
                    " ref_BelmeMex_meas_loc.ml_db_id = meas_loc_type.ml_db_id AND   " & _
                    " ref_BelmeMex_meas_loc.ml_type_code = meas_loc_type.ml_type_code  "


        ' Because both joins are inner joins, a location without a matching section type or
        ' location type never appears, with or without filters.
        If only_structure Then
            sql_query &= " where 1=2 "
        Else
            If Not (sql_where = "") Then
                sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
            End If
        End If


        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_command
        sql_dataadapter.Fill(return_dataset, "q_belmemex_meas_location_by_asset_type")


        ' Under STRUCTURE_ONLY this count is 0, since no rows are fetched.
        Return return_dataset.Tables("q_belmemex_meas_location_by_asset_type").Rows.Count

    End Function

End Class
End Namespace
