' Builds two parameterized SQL report queries over test-event data, runs each through a
' SqlDataAdapter on the caller's connection, fills a named table in the caller's DataSet and
' returns that table's row count. Each query method reads key/value rows from sql_parameters. Some
' keys set flags, and the others become "@pN" filter clauses whose values go into the command's
' parameter collection. The asset, measurement-type and event-time conditions come from
' _clsDBGlobs.BuildParamList, and the select list comes from _clsDBGlobs.BuildSelectColumns.
' Unless only a count is asked for, the main rows are wrapped as "asset", left-joined to a
' "baseline" subquery on asset UUID and mloc id, and ordered.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' Keys from sql_parameters are placed into the SQL text as column identifiers, so trailing
    ''' spaces are trimmed and every "]" is doubled before bracketing. For example, "asset]x "
    ''' becomes "[asset]]x]", which the server reads as one bracketed name.
    ''' </summary>
    Private Shared Function QuoteTestColumnName(ByVal column_name As Object) As String
        Return "[" & RTrim(CStr(column_name)).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Builds and runs the motor scalar report query for the given assets and measurement types,
    ''' joined with baseline values, into the "q_belmemex_report_scalar_data" table. sql_parameters rows
    ''' hold a key in column 0 and a value in column 1.
    ''' </summary>
    Public Function q_belmemex_report_scalar_data(ByVal sql_connection As SqlClient.SqlConnection, _
ByVal sql_parameters(,) As Object, _
ByVal return_columns(,) As Object, _
ByVal asset_list_dataset As System.Data.DataSet, _
Optional ByVal ml_types_dataset As System.Data.DataSet = Nothing, _
Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim str_sql, filter_str As String
        Dim filters_found As Boolean
        Dim col_id, i As Integer
        Dim count_only As Boolean
        Dim show_all_ranges As Boolean
        Dim col_last_n_data As Boolean
        Dim last_n_data As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter
        Dim asset_param_list As String = ""
        Dim ml_type_param_list As String = ""
        Dim all_gmt_event_param_list As String
        Dim baseline_gmt_event_param_list As String
        Dim test_type_id As Integer = 0

        filter_str = ""
        col_last_n_data = False

        ' Each row's index also names its parameter, so the names stay unique even when rows are
        ' skipped. For example, if only rows 0 and 2 have values, the SQL uses @p0 and @p2 and no
        ' @p1.
        Dim nParameters As Integer = UBound(sql_parameters, 1)
        For i = 0 To nParameters
            ' A row with an empty value adds no filter, sets no flag and adds no parameter.
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    ' COUNT_ONLY with value 1 switches the query to count(*) and later drops the
                    ' baseline join and the ordering.
                    Case "COUNT_ONLY" : If sql_parameters(i, 1) = 1 Then count_only = True
                    ' MIN_GMT_EVENT and MAX_GMT_EVENT give inclusive bounds on the event time.
                    Case "MIN_GMT_EVENT" : filter_str = filter_str & "BelmeMex_test_event.gmt_event >= @p" & i & " and "
                    Case "MAX_GMT_EVENT" : filter_str = filter_str & "BelmeMex_test_event.gmt_event <= @p" & i & " and "
                    ' SHOW_ALL = 1 removes the ordering_seq > 0 restriction added below. Any other
                    ' non-empty value keeps it.
                    Case "SHOW_ALL" : If sql_parameters(i, 1) = 1 Then show_all_ranges = True Else show_all_ranges = False
                    Case "BELMEMEX_AS_SECT_ID", "TEST_TYPE_ID"
                        ' TEST_TYPE_ID still becomes a filter like BELMEMEX_AS_SECT_ID. It is also
                        ' kept so that the event-time lists below can be built for that test type.
                        If UCase(RTrim(sql_parameters(i, 0))) = "TEST_TYPE_ID" Then
                            test_type_id = sql_parameters(i, 1)
                        End If
                        filter_str = filter_str & "BelmeMex_test_event." & QuoteTestColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                    ' In this query, site and asset keys filter meas_location. The num-data query
                    ' filters the same keys on BelmeMex_test_event instead.
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID" : filter_str = filter_str & "meas_location." & QuoteTestColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                    ' The measurement-location type filters the reference meas_loc table, not the
                    ' test event.
                    Case "BELMEMEX_MLOC_TYPE_ID" : filter_str = filter_str & "ref_belmemex_meas_loc." & QuoteTestColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "

                    Case "LAST_N_DATA" : last_n_data = sql_parameters(i, 1) : col_last_n_data = True
                    ' Any key not listed here becomes an equality filter on the BelmeMex_test_event
                    ' column of that name.
                    Case Else : filter_str = filter_str & "BelmeMex_test_event." & QuoteTestColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                End Select
                ' A parameter is added for every non-empty row, flag keys included, with the raw
                ' value from column 1.
                sql_cmd.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
            End If
        Next

        ' When the asset table has no rows, no asset condition is added and the query is not
        ' limited to any asset list. asset_list_dataset must hold at least one table.
        If asset_list_dataset.Tables(0).Rows.Count > 0 Then asset_param_list = _clsDBGlobs.BuildParamList("Assets", asset_list_dataset, 0, False, False, False)
        ' ml_types_dataset is read here without a Nothing check, so callers must pass a DataSet
        ' with at least one table.
        If ml_types_dataset.Tables(0).Rows.Count > 0 Then ml_type_param_list = _clsDBGlobs.BuildParamList("MLTypes", ml_types_dataset, 0, False, False, False)
        ' With a positive test type, both event-time lists are built for that type, and only the
        ' baseline list passes True as the fourth argument. Otherwise both calls pass False. With
        ' test_type_id at its default 0, the two lists are then built from identical arguments.
        If test_type_id > 0 Then
            all_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, False, False, False)
            baseline_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, True, False, False)
        Else
            all_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, 0, False, False, False)
            baseline_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, False, False, False)
        End If
        ' With count_only, the filled table holds the single count(*) row. The method then returns
        ' 1, and the count itself is in that row's first column.
        If count_only Then
            str_sql = "Select count(*) "
        Else
            str_sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
        End If
        ' The joins follow a path from reference meas locations to test mlocs, then meas_location,
        ' numeric measurement events, and finally the test event matched on time, section and test
        ' type. The two segment tables are left-joined, so assets with no segment rows are kept.
        str_sql = str_sql & _
            " FROM ref_belmemex_meas_loc INNER JOIN ref_belmemex_test_mloc ON ref_belmemex_meas_loc.belmemex_mloc_id = ref_belmemex_test_mloc.belmemex_mloc_id and ref_belmemex_meas_loc.belmemex_as_sect_id = ref_belmemex_test_mloc.belmemex_as_sect_id" & _
            " INNER JOIN meas_location ON ref_belmemex_meas_loc.ml_db_site = meas_location.ml_db_site AND ref_belmemex_meas_loc.ml_db_id = meas_location.ml_db_id AND ref_belmemex_meas_loc.ml_type_code = meas_location.ml_type_code" & _
            " INNER JOIN mevent_num_data ON meas_location.meas_loc_site = mevent_num_data.meas_loc_site AND meas_location.UUID = mevent_num_data.meas_loc_UUID" & _
            " INNER JOIN BelmeMex_test_event ON mevent_num_data.gmt_event = BelmeMex_test_event.gmt_event AND ref_BelmeMex_test_mloc.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id      AND ref_BelmeMex_test_mloc.test_type_id = BelmeMex_test_event.test_type_id" & _
            " LEFT JOIN asset_on_segment on asset_on_segment.uuid=BelmeMex_test_event.asset_uuid LEFT JOIN segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid "

        ' Every clause added in the loop ends in " and ", so the built text goes through
        ' removeLastAndORInString before more clauses follow. With no clauses, "(1 = 1)" gives the
        ' " and " appends below a valid left side.
        If filter_str <> "" Then
            filter_str = ClsUtil.removeLastAndORInString(filter_str)
        Else
            filter_str = "(1 = 1)"
        End If
        If asset_param_list <> "" Then filter_str = filter_str & " and " & asset_param_list
        If ml_type_param_list <> "" Then filter_str = filter_str & " and " & ml_type_param_list
        ' This mim_tech_id condition is added on every call, whatever the parameters.
        filter_str = filter_str & " and (ref_belmemex_test_mloc.mim_tech_id = 8) "
        If show_all_ranges = False Then
            filter_str = filter_str & " and (ref_belmemex_test_mloc.ordering_seq > 0)"
        End If

        ' The all-events time list is joined with " and " whatever it contains.
        str_sql = str_sql & " where " & filter_str & " and " & all_gmt_event_param_list

        If count_only = False Then
            ' The filtered rows become the derived table "asset". The left outer join keeps asset
            ' rows that have no baseline match, with null baseline columns. The baseline subquery
            ' is limited only by the baseline time list and the fixed joins. The caller's filters
            ' do not reach it.
            str_sql = "Select * from (" & str_sql & ") as asset left outer join " & _
            "(  SELECT DISTINCT meas_location.lc_belmemex_mloc_id AS belmemex_mloc_id2, BelmeMex_test_event.asset_org_site as asset_org_site2, BelmeMex_test_event.asset_UUID as asset_UUID2, " & _
            "mevent_num_data.data_value AS baseline_value, mevent_num_data.lc_status AS baseline_status, BelmeMex_test_event.gmt_event as 'baseline_value_gmt', mevent_num_data.data_value as 'baseline_display_label'  " & _
            " FROM ref_BelmeMex_meas_loc  " & _
            " INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id   " & _
            " INNER JOIN meas_location ON ref_BelmeMex_meas_loc.ml_db_site = meas_location.ml_db_site AND          " & _
            " ref_BelmeMex_meas_loc.ml_db_id = meas_location.ml_db_id AND ref_BelmeMex_meas_loc.ml_type_code =meas_location.ml_type_code   " & _
            " INNER JOIN mevent_num_data ON meas_location.meas_loc_site = mevent_num_data.meas_loc_site AND meas_location.UUID = mevent_num_data.meas_loc_UUID  " & _
            " INNER JOIN BelmeMex_test_event ON mevent_num_data.gmt_event = BelmeMex_test_event.gmt_event AND          " & _
            " ref_BelmeMex_test_mloc.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND ref_BelmeMex_test_mloc.test_type_id= BelmeMex_test_event.test_type_id   " & _
            " WHERE (" & baseline_gmt_event_param_list & ")) as baseline" & _
            " on asset.UUID = baseline.asset_UUID2 and asset.belmemex_mloc_id = baseline.belmemex_mloc_id2 "
            ' Newest data comes first within each asset. asset.UUID, asset.data_value_gmt,
            ' asset.ordering_seq and asset.belmemex_mloc_id are only available if return_columns
            ' selects them.
            str_sql = str_sql & " order by asset.UUID, asset.data_value_gmt desc, asset.ordering_seq"
        End If
        ' Parameters added in the loop travel with this command. SqlDataAdapter.Fill opens a
        ' closed connection and closes it again, and it leaves an already open connection open.
        sql_cmd.CommandText = str_sql
        sql_cmd.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_cmd
        ' return_dataset is optional, yet it is filled and read here without a Nothing check, so
        ' callers must supply one.
        sql_data_adapter.Fill(return_dataset, "q_belmemex_report_scalar_data")
        ' The result is the row count of the named table after the fill.
        q_belmemex_report_scalar_data = return_dataset.Tables("q_belmemex_report_scalar_data").Rows.Count

    End Function
    ''' <summary>
    ''' Builds and runs the numeric test-event data query into the
    ''' "q_belmemex_report_test_event_num_data" table. It also supports NODE_TYPE and ENTIRE_SITE keys.
    ''' With ENTIRE_SITE set, it returns only each asset's latest event.
    ''' </summary>
    Public Function q_belmemex_report_test_event_num_data(ByVal sql_connection As SqlClient.SqlConnection, _
ByVal sql_parameters(,) As Object, _
ByVal return_columns(,) As Object, _
ByVal asset_list_dataset As System.Data.DataSet, _
Optional ByVal ml_types_dataset As System.Data.DataSet = Nothing, _
Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer
        Dim filters_found, count_only, show_all_ranges, col_last_n_data, show_max_segment_majority As Boolean
        Dim str_sql, filter_str As String
        Dim col_id, nParameters As Integer
        Dim i As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter
        Dim asset_param_list As String = ""
        Dim ml_type_param_list As String = ""
        Dim all_gmt_event_param_list As String
        Dim baseline_gmt_event_param_list As String
        Dim last_n_data As Integer
        Dim test_type_id As Integer = 0
        Dim node_type As String
        Dim entire_site As Boolean
        Dim filter_str_tmp As String

        filter_str = ""
        col_last_n_data = False

        ' Parsing follows the same rules as the scalar query: the row index names @p{i}, and rows
        ' with empty values are skipped.
        nParameters = UBound(sql_parameters, 1)
        For i = 0 To nParameters
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY" : If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "NODE_TYPE" : If sql_parameters(i, 1) = "A" Then node_type = "A" Else node_type = "S"
                    ' ENTIRE_SITE with value 0 keeps normal filtering. Any other non-empty value
                    ' changes the asset list argument and wraps the WHERE clause in the per-group
                    ' latest-event restriction below.
                    Case "ENTIRE_SITE" : If sql_parameters(i, 1) = 0 Then entire_site = False Else entire_site = True
                    Case "MIN_GMT_EVENT" : filter_str = filter_str & "BelmeMex_test_event.gmt_event >= @p" & i & " and "
                    Case "MAX_GMT_EVENT" : filter_str = filter_str & "BelmeMex_test_event.gmt_event <= @p" & i & " and "
                    Case "SHOW_ALL" : If sql_parameters(i, 1) = 1 Then show_all_ranges = True Else show_all_ranges = False
                    ' Site and asset keys filter BelmeMex_test_event here, not meas_location.
                    Case "BELMEMEX_AS_SECT_ID", "ASSET_ORG_SITE", "ASSET_ID", "TEST_TYPE_ID", "ASSET_UUID"
                        ' TEST_TYPE_ID both filters the event and selects the test-type form of
                        ' the event-time lists.
                        If UCase(RTrim(sql_parameters(i, 0))) = "TEST_TYPE_ID" Then
                            test_type_id = sql_parameters(i, 1)
                        End If
                        filter_str = filter_str & "BelmeMex_test_event." & QuoteTestColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "

                    ' As in the scalar query, the measurement-location type filters the reference
                    ' meas_loc table.
                    Case "BELMEMEX_MLOC_TYPE_ID" : filter_str = filter_str & "ref_belmemex_meas_loc." & QuoteTestColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                    Case "LAST_N_DATA" : last_n_data = sql_parameters(i, 1) : col_last_n_data = True
                    Case Else : filter_str = filter_str & "BelmeMex_test_event." & QuoteTestColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                End Select
                ' Every non-empty row, flag keys included, gets its @p{i} parameter.
                sql_cmd.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
            End If
        Next

        ' entire_site is passed to BuildParamList as 1 or 0 in the fifth argument. All other list
        ' calls pass False there.
        If asset_list_dataset.Tables(0).Rows.Count > 0 Then asset_param_list = _clsDBGlobs.BuildParamList("Assets", asset_list_dataset, 0, False, IIf(entire_site, 1, 0), False)
        If ml_types_dataset.Tables(0).Rows.Count > 0 Then ml_type_param_list = _clsDBGlobs.BuildParamList("MLTypes", ml_types_dataset, 0, False, False, False)
        ' The choice of lists matches the scalar query: only a positive test type gives a baseline
        ' list built with True as the fourth argument.
        If test_type_id > 0 Then
            all_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, False, False, False)
            baseline_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, True, False, False)
        Else
            all_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, 0, False, False, False)
            baseline_gmt_event_param_list = _clsDBGlobs.BuildParamList("GMT", asset_list_dataset, test_type_id, False, False, False)
        End If
        If count_only = True Then
            str_sql = "Select count(*) "
        Else
            ' data_value_gmt is always selected first here, so the outer ordering can rely on it
            ' whatever return_columns holds. The comma assumes BuildSelectColumns returns at least
            ' one column.
            str_sql = "SELECT BelmeMex_test_event_num_data.gmt_event as data_value_gmt," & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Numeric data joins its test event on all four keys: test type, asset, section and time.
        ' It joins the reference meas_loc and num_prop tables on mloc and section. ordering_seq in
        ' this query comes from num_prop.
        str_sql = str_sql & _
   " FROM BelmeMex_test_event_num_data INNER JOIN BelmeMex_test_event ON BelmeMex_test_event_num_data.test_type_id = BelmeMex_test_event.test_type_id AND   BelmeMex_test_event_num_data.asset_UUID = BelmeMex_test_event.asset_UUID AND BelmeMex_test_event_num_data.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND   BelmeMex_test_event_num_data.gmt_event = BelmeMex_test_event.gmt_event INNER JOIN ref_BelmeMex_meas_loc ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id INNER JOIN ref_BelmeMex_test_event_num_prop ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_test_event_num_prop.belmemex_mloc_id AND BelmeMex_test_event_num_data.test_type_id =   ref_BelmeMex_test_event_num_prop.test_type_id AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_test_event_num_prop.belmemex_as_sect_id " & _
   "LEFT JOIN asset_on_segment on asset_on_segment.uuid=BelmeMex_test_event.asset_uuid LEFT JOIN segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid "

        ' Each loop clause ends in " and ", so the text goes through removeLastAndORInString. "(1
        ' = 1)" stands in when the loop added nothing.
        If filter_str <> "" Then
            filter_str = ClsUtil.removeLastAndORInString(filter_str)
        Else
            filter_str = "(1 = 1)"
        End If
        filter_str_tmp = filter_str
        If asset_param_list <> "" Then filter_str = filter_str & " and " & asset_param_list
        If ml_type_param_list <> "" Then filter_str = filter_str & " and " & ml_type_param_list
        ' Unlike the scalar query, there is no mim_tech_id condition, and the ordering_seq rule
        ' applies to num_prop.
        If show_all_ranges = False Then
            filter_str = filter_str & " and (ref_BelmeMex_test_event_num_prop.ordering_seq > 0)"
        End If
        If entire_site = False Then
            ' The event-time list comes first here, then the caller's filters and the asset and
            ' type lists.
            str_sql = str_sql & " where " & all_gmt_event_param_list & If(filter_str <> "", " and " & filter_str, "")
        Else
            ' For an entire site, only each group's latest gmt_event is kept. A group is one
            ' asset, org site, site code, test type and section; the event-time list and the
            ' caller's filters are applied to the outer rows.
            str_sql = str_sql & " where " & "BelmeMex_test_event_num_data.gmt_event in (" &
                "SELECT MAX(BelmeMex_test_event.gmt_event) " &
                "FROM asset_on_segment " &
                "INNER JOIN BelmeMex_test_event ON asset_on_segment.asset_UUID = BelmeMex_test_event.asset_UUID " &
                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " &
                "GROUP BY BelmeMex_test_event.asset_UUID, BelmeMex_test_event.asset_org_site, segment_on_site.site_code, BelmeMex_test_event.test_type_id, BelmeMex_test_event.belmemex_as_sect_id " &
                ") and " & all_gmt_event_param_list & If(filter_str <> "", " and " & filter_str, "")
        End If
        If count_only = False Then
            If entire_site = True Then
                str_sql = "Select * from (" & str_sql
            Else
                str_sql = "Select * from (" & str_sql
            End If
            ' The baseline subquery keeps data at the latest event time of each grouping that has
            ' baseline = 1, within the baseline time list. The grouping here also includes the
            ' update columns, so one asset can yield several such times. Select * returns columns
            ' from both sides, and some names repeat, such as data_value_gmt and data_value. The
            ' adapter fills repeated names by appending a number, for example data_value_gmt1.
            str_sql = str_sql & ") as asset left outer join " & _
            "(SELECT TOP 100 PERCENT BelmeMex_test_event_num_data.gmt_event AS data_value_gmt, BelmeMex_test_event.asset_org_site AS asset_org_site2, BelmeMex_test_event.asset_UUID AS asset_UUID2, BelmeMex_test_event.belmemex_as_sect_id AS belmemex_as_sect_id, BelmeMex_test_event_num_data.data_value AS data_value, BelmeMex_test_event_num_data.belmemex_mloc_id AS belmemex_mloc_id2 FROM BelmeMex_test_event_num_data INNER JOIN BelmeMex_test_event ON BelmeMex_test_event_num_data.test_type_id = BelmeMex_test_event.test_type_id AND BelmeMex_test_event_num_data.asset_UUID = BelmeMex_test_event.asset_UUID AND BelmeMex_test_event_num_data.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND BelmeMex_test_event_num_data.gmt_event = BelmeMex_test_event.gmt_event INNER JOIN  ref_BelmeMex_meas_loc ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id INNER JOIN ref_BelmeMex_test_event_num_prop ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_test_event_num_prop.belmemex_mloc_id AND BelmeMex_test_event_num_data.test_type_id = ref_BelmeMex_test_event_num_prop.test_type_id AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_test_event_num_prop.belmemex_as_sect_id " &
            "WHERE (BelmeMex_test_event_num_data.gmt_event IN (SELECT MAX(BelmeMex_test_event.gmt_event)      FROM asset_on_segment      " &
            "INNER JOIN BelmeMex_test_event ON asset_on_segment.asset_UUID = BelmeMex_test_event.asset_UUID       " &
            "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID      " &
            "GROUP BY BelmeMex_test_event.asset_UUID, BelmeMex_test_event.asset_org_site, segment_on_site.site_code, BelmeMex_test_event.test_type_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.baseline, BelmeMex_test_event.gmt_last_updated, BelmeMex_test_event.last_upd_db_site, BelmeMex_test_event.last_upd_db_id HAVING (BelmeMex_test_event.baseline = 1))) AND (" & baseline_gmt_event_param_list & ")) baseline ON asset.UUID = baseline.asset_UUID2 AND asset.belmemex_mloc_id = baseline.belmemex_mloc_id2"
            ' Rows come newest first within each asset. asset.UUID and asset.ordering_seq must be
            ' among the selected return_columns.
            str_sql = str_sql & " order by asset.UUID, asset.data_value_gmt desc, asset.ordering_seq"
        End If
        ' The command runs with the parameters from the loop on the caller's connection. Fill
        ' opens a closed connection only for the duration of the call.
        sql_cmd.CommandText = str_sql
        sql_cmd.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_cmd
        ' As in the scalar query, return_dataset must not be Nothing.
        sql_data_adapter.Fill(return_dataset, "q_belmemex_report_test_event_num_data")
        ' The result is the row count of the named table after the fill. With COUNT_ONLY, that is
        ' the single count row.
        q_belmemex_report_test_event_num_data = return_dataset.Tables("q_belmemex_report_test_event_num_data").Rows.Count

    End Function

End Class
End Namespace
