' Builds and runs parameterized SELECT statements over test-event, user test-setup, probe and
' test-location tables. Each query fills a DataSet supplied by the caller with one named table and
' returns that table's row count. Every query method takes the same path. It walks the two-column
' sql_parameters array and turns control keys such as COUNT_ONLY or STRUCTURE_ONLY into flags. It
' turns every other non-empty row into an equality filter bound as a SqlParameter named after the
' row index. It then chooses a column list from _clsDBGlobs.BuildSelectColumns, appends joins and
' the WHERE text, and hands the command to a SqlDataAdapter. Nothing is shared between calls,
' since each builds its own command and adapter on the connection it is given.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' sql_parameters holds one filter or option per row, with the name in column 0 and the value
    ''' in column 1. return_columns is passed to BuildSelectColumns for the full select. Fills the
    ''' table "q_belmemex_as_test_event_list_with_sg_info" and returns its row count.
    ''' </summary>
    Public Function q_belmemex_as_test_event_list_with_sg_info(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim nextParm As Integer
        ' UBound gives the last index of the first dimension, so the loop below visits every row;
        ' an array with a single row gives 0 and one pass.
        Dim number_parm_recs As Integer = UBound(sql_parameters)
        ' The command is created before the loop so that each filter row can add its parameter as
        ' soon as it is read.
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim select_statement As String = ""
        Dim parm_name As String

        Dim count_only As Boolean
        Dim installed_only As Boolean
        Dim baseline_only As Boolean
        ' max_records keeps its default of 0 here, and the Fill overload used below treats a
        ' maximum of 0 as no limit, so every row is returned.
        Dim max_records As Integer

        For nextParm = 0 To number_parm_recs
            ' Rows whose value is empty are skipped entirely, so a control key with an empty value
            ' leaves its flag False and adds no filter.
            If sql_parameters(nextParm, 1) <> "" Then
                ' Only the key used for matching is trimmed and upper-cased; the filter branches
                ' pass the name as given in column 0 to QuoteColumnName.
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        ' The value must compare equal to the number 1, so 1 or "1" sets the flag,
                        ' while the two keys below compare with the string "True" instead.
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If

                    Case "INSTALLED_ONLY"
                        If sql_parameters(nextParm, 1) = "True" Then
                            installed_only = True
                        End If
                    ' BASELINE_ONLY is the only flag that a later row can reset, so with two
                    ' BASELINE_ONLY rows the last one decides.
                    Case "BASELINE_ONLY"
                        If sql_parameters(nextParm, 1) = "True" Then
                            baseline_only = True
                        Else
                            baseline_only = False
                        End If
                    Case "MIN_GMT_EVENT"
                        ' Parameter names come from the row index, which keeps them unique; for
                        ' example, COUNT_ONLY in row 0 and MIN_GMT_EVENT in row 1 give
                        ' "...gmt_event >= @p1 and " with @p1 bound and no @p0 at all.
                        where_clause = where_clause & "BelmeMex_test_event.gmt_event >= @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                    Case "MAX_GMT_EVENT"
                        where_clause = where_clause & "BelmeMex_test_event.gmt_event <= @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                    Case "SEGMENT_SITE"
                        ' SEGMENT_SITE and SEGMENT_UUID filter tables reached through the segment
                        ' side of the joins rather than BelmeMex_test_event.
                        where_clause = where_clause & "segment_on_site.site_code =@p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                    Case "SEGMENT_UUID"
                        ' The column name is column 0 as the caller spelled it, not the
                        ' upper-cased key, qualified by asset_on_segment.
                        where_clause = where_clause & "asset_on_segment." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                    Case Else
                        ' Any other name is taken as a BelmeMex_test_event column; a name that is
                        ' not a column there fails only when Fill runs the command.
                        where_clause = where_clause & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next
        ' The count counts the rows of the full select: same joins, same filters.
        If count_only = True Then
            sql_statement = "Select count(*) "
        Else
            sql_statement = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' BelmeMex_test_event and the four tables joined to it form one nested group whose ON
        ' clause comes after them. That group is matched to asset_on_segment through
        ' as_test_event_on_sg on both asset and segment UUID. The left joins keep events with
        ' no test location item and segments with no site, but a SEGMENT_SITE filter in the
        ' WHERE drops rows whose site is null.
        sql_statement = sql_statement &
        " FROM segment " &
        " INNER JOIN asset_on_segment ON segment.segment_uuid = asset_on_segment.segment_uuid " &
        " INNER JOIN BelmeMex_test_event " &
        "       INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id " &
        "       INNER JOIN agent ON BelmeMex_test_event.agent_uuid = agent.agent_uuid " &
        "       INNER JOIN BelmeMex_agent ON BelmeMex_test_event.agent_uuid = BelmeMex_agent.agent_uuid AND agent.agent_uuid = BelmeMex_agent.agent_uuid " &
        "       INNER JOIN as_test_event_on_sg ON BelmeMex_test_event.test_type_id = as_test_event_on_sg.test_type_id AND BelmeMex_test_event.asset_UUID = as_test_event_on_sg.asset_UUID AND " &
        "                                         BelmeMex_test_event.belmemex_as_sect_id = as_test_event_on_sg.belmemex_as_sect_id AND BelmeMex_test_event.gmt_event = as_test_event_on_sg.gmt_event " &
        "       ON asset_on_segment.asset_UUID = as_test_event_on_sg.asset_UUID AND " &
        "          asset_on_segment.segment_uuid =  as_test_event_on_sg.segment_uuid " &
        " LEFT OUTER JOIN BelmeMex_test_loc_items ON BelmeMex_test_event.test_loc_item_id = BelmeMex_test_loc_items.Test_Loc_Item_ID " &
        " LEFT OUTER JOIN ref_BelmeMex_test_loc_type ON BelmeMex_test_loc_items.Test_Loc_Type_ID = ref_BelmeMex_test_loc_type.test_loc_type_id " &
         " left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "
        ' The ORDER BY is added only inside this branch, so with no filter row the full select is
        ' not ordered.
        If where_clause <> "" Then
            ' Each fragment ends in " and ", and the whole clause passes through
            ' ClsUtil.removeLastAndORInString before it is placed after WHERE.
            sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
            If baseline_only = True Then
                ' The baseline test is joined with AND after the filters and before any ORDER BY,
                ' which has to stay last in the statement.
                sql_statement = sql_statement & " and BelmeMex_test_event.baseline = 1 "
            End If
            ' The count form gets no ORDER BY because count(*) yields one aggregate row, and SQL
            ' Server rejects ordering it by a column that is neither grouped nor aggregated.
            If count_only = False Then
                sql_statement = sql_statement & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
            End If
        ElseIf baseline_only = True Then
            ' With no filters but BASELINE_ONLY set, the baseline test becomes the whole WHERE
            ' clause, and this path adds no ordering.
            sql_statement = sql_statement & " where BelmeMex_test_event.baseline = 1 "
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        ' Fill needs a real DataSet, so callers must pass return_dataset despite its Optional
        ' default. If the DataSet already holds a table of this name, the new rows are added to
        ' it.
        da.Fill(return_dataset, 0, max_records, "q_belmemex_as_test_event_list_with_sg_info")
        ' In the count form the table holds a single row with the count in its first column, so
        ' the return is 1 and the count itself must be read from that row.
        Return return_dataset.Tables("q_belmemex_as_test_event_list_with_sg_info").Rows.Count
    End Function
    ''' <summary>
    ''' Fills an empty table shaped like ts_user_global_num_data: WHERE 1 = 2 matches no row, but
    ''' the adapter still builds the columns from the result set. sql_parameters and return_columns
    ''' are not read, and the return is 0 when the table is new.
    ''' </summary>
    Public Function q_belmemex_ts_user_global_num_data_tmp(ByVal sql_connection As SqlConnection,
                                                       ByVal sql_parameters(,) As Object,
                                                       ByVal return_columns(,) As Object,
                                                       Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_statement As String

        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        sql_statement = "SELECT * " &
                "FROM ts_user_global_num_data where 1 = 2"
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_global_num_data_tmp")
        Return return_dataset.Tables("q_belmemex_ts_user_global_num_data_tmp").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ts_user_global_num_data joined through model and the reference tables for setup, test
    ''' type, engineering unit, asset and section types and technology classes. STRUCTURE_ONLY takes
    ''' precedence over COUNT_ONLY and every filter, and the filter clause is used only in the count
    ''' and full forms.
    ''' </summary>
    Public Function q_belmemex_ts_user_global_num_data(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim nextParm As Integer
        Dim count_only As Boolean
        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        ' templimit_zero holds the STRUCTURE_ONLY flag in this method.
        Dim templimit_zero As Boolean = False
        Dim parm_name As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            templimit_zero = True
                        End If
                    Case Else
                        ' Filters are always qualified with ts_user_global_num_data, so they apply
                        ' the same way to the count, which reads that table alone, and to the
                        ' joined select.
                        where_clause = where_clause & "ts_user_global_num_data." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next
        If templimit_zero = True Then
            ' The schema-only form takes the base table's own columns with * rather than
            ' return_columns, so its table can have different columns from the full select's.
            sql_statement = "Select * FROM ts_user_global_num_data where 1 = 2 "
        Else
            If count_only = True Then
                ' The count reads ts_user_global_num_data without the inner joins or DISTINCT of
                ' the full select. It can therefore differ from the number of rows that select
                ' returns, for example when a data row has no model match.
                sql_statement = "Select count(*) FROM ts_user_global_num_data  "
            Else
                ' DISTINCT collapses identical rows that several matching reference rows can
                ' produce. Each INNER JOIN drops rows without a match, so a row whose user_g_ts_id
                ' equals no model.lc_ts_tmp_id is not returned.
                sql_statement = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_user_global_num_data " &
                       "INNER JOIN model ON ts_user_global_num_data.user_g_ts_id = model.lc_ts_tmp_id " &
                       "INNER JOIN ref_BelmeMex_ts_setup ON ts_user_global_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id " &
                       " INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id " &
                       "INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_ts_setup.test_type_id = ref_BelmeMex_test_type.test_type_id " &
                       "INNER JOIN eng_unit_type ON ref_BelmeMex_ts_setup.eu_db_site = eng_unit_type.eu_db_site AND " &
                       "ref_BelmeMex_ts_setup.eu_db_id = eng_unit_type.eu_db_id AND " &
                       "ref_BelmeMex_ts_setup.eu_type_code = eng_unit_type.eu_type_code " &
                       "INNER JOIN ref_BelmeMex_asset_type ON model.as_db_site = ref_BelmeMex_asset_type.as_db_site AND " &
                       "model.as_db_id = ref_BelmeMex_asset_type.as_db_id AND " &
                       "model.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
                       "INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id AND ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id " &
                       "INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_test_type.test_type_id = ref_BelmeMex_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id " &
                       "INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id " &
                       "INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "
            End If
            ' The filter clause follows whichever of the count or full forms was chosen, and no
            ' form of this query is ordered.
            If where_clause <> "" Then
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_global_num_data")
        Return return_dataset.Tables("q_belmemex_ts_user_global_num_data").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ts_user_global alone, with no joins. The WHERE text is built in templimit_zero, which
    ''' ends up as the schema-only condition, the filter clause or empty, and the statement is
    ''' assembled in one step from ret_columns, the table and that text.
    ''' </summary>
    Public Function q_belmemex_ts_user_global(ByVal sql_connection As SqlConnection,
                                               ByVal sql_parameters(,) As Object,
                                               ByVal return_columns(,) As Object,
                                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim ret_columns As String
        Dim nextParm As Integer
        Dim count_only As Boolean
        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim parm_name As String
        ' rt_cr_only holds the STRUCTURE_ONLY flag in this method.
        Dim rt_cr_only As Boolean = False
        Dim templimit_zero As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            rt_cr_only = True
                        End If
                    Case Else
                        where_clause = where_clause & "ts_user_global." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next

        ' Starting empty means that with neither STRUCTURE_ONLY nor any filter the SELECT has no
        ' WHERE and returns the whole table.
        templimit_zero = ""
        If rt_cr_only = True Then
            ' The schema-only form ignores COUNT_ONLY and filters; for example, STRUCTURE_ONLY = 1
            ' plus a filter row gives "SELECT  *  FROM ts_user_global  where 1 = 2".
            ret_columns = " * "
            templimit_zero = " where 1 = 2"
        Else
            If count_only = True Then
                ret_columns = " count(*) "
            Else
                ' The count and full forms differ only in this column list and share the same
                ' filter text.
                ret_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            If where_clause <> "" Then
                templimit_zero = " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        sql_statement = "SELECT " & ret_columns & " FROM ts_user_global " & templimit_zero
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_global")
        Return return_dataset.Tables("q_belmemex_ts_user_global").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ts_user_probe, joined to ref_BelmeMex_probes only in the full form, while the
    ''' schema-only and count forms read ts_user_probe alone. Filters are qualified with
    ''' ts_user_probe, so the same clause fits both the plain and the joined form.
    ''' </summary>
    Public Function q_belmemex_ts_user_probe(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim nextParm As Integer
        Dim count_only As Boolean
        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim templimit_zero As Boolean = False
        Dim parm_name As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            templimit_zero = True
                        End If
                    Case Else
                        where_clause = where_clause & "ts_user_probe." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next

        If templimit_zero = True Then
            ' The schema-only form returns no rows and ignores COUNT_ONLY and every filter.
            sql_statement = "Select * FROM ts_user_probe where 1 = 2"
        Else
            If count_only = True Then
                sql_statement = "Select count(*) FROM ts_user_probe"
            Else
                ' The left join keeps user probe rows that have no matching entry in
                ' ref_BelmeMex_probes.
                sql_statement = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
               " FROM ts_user_probe LEFT OUTER JOIN ref_BelmeMex_probes ON ts_user_probe.probe_id = ref_BelmeMex_probes.probe_id "
            End If
            If where_clause <> "" Then
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
                ' Ordering is added only when a filter exists and only to the full select, because
                ' the count yields a single aggregate row.
                If count_only = False Then
                    sql_statement = sql_statement & " order by test_type_id"
                End If
            End If
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_probe")
        Return return_dataset.Tables("q_belmemex_ts_user_probe").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ts_user_test_location alone. STRUCTURE_ONLY yields an empty table with all its
    ''' columns. Otherwise the column list is count(*) or the return_columns list, followed by any
    ''' filter clause and, for the full list with filters, an ordering on test_type_id.
    ''' </summary>
    Public Function q_belmemex_ts_user_test_location(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim ret_columns As String
        Dim nextParm As Integer
        Dim count_only As Boolean
        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim templimit_zero As Boolean = False
        Dim parm_name As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            templimit_zero = True
                        End If
                    Case Else
                        where_clause = where_clause & "ts_user_test_location." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next

        If templimit_zero = True Then
            sql_statement = "Select * FROM ts_user_test_location where 1 = 2"
        Else
            If count_only = True Then
                ' The count and full forms share the FROM and filter text below; only this column
                ' list differs between them.
                ret_columns = " count(*) "
            Else
                ret_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            sql_statement = "SELECT " & ret_columns &
               " FROM ts_user_test_location "
            If where_clause <> "" Then
                ' As in q_belmemex_ts_user_probe, ordering is added only when there is a filter.
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
                If count_only = False Then
                    sql_statement = sql_statement & " order by test_type_id"
                End If
            End If
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_test_location")
        Return return_dataset.Tables("q_belmemex_ts_user_test_location").Rows.Count
    End Function
    ''' <summary>
    ''' Filters the same way as q_belmemex_ts_user_test_location but never orders. The table it fills
    ''' is named with "location" in the singular, and callers must use that name to read it.
    ''' </summary>
    Public Function q_belmemex_ts_user_test_locations_by_user_g_ts_id(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim nextParm As Integer
        Dim count_only As Boolean

        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim templimit_zero As Boolean = False
        Dim parm_name As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            templimit_zero = True
                        End If
                    Case Else
                        ' A user_g_ts_id row, like any other key that is not a control key,
                        ' becomes an equality filter on ts_user_test_location with its own @p
                        ' parameter.
                        where_clause = where_clause & "ts_user_test_location." & QuoteColumnName(sql_parameters(nextParm, 0)) & " = @p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next
        If templimit_zero = True Then
            ' As in the other methods, STRUCTURE_ONLY takes precedence over COUNT_ONLY and over
            ' every filter.
            sql_statement = "Select * FROM ts_user_test_location where 1 = 2 "
        Else
            If count_only = True Then
                sql_statement = "Select count(*) FROM ts_user_test_location  "
            Else
                sql_statement = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                    " FROM ts_user_test_location "
            End If
            If where_clause <> "" Then
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        da.Fill(return_dataset, "q_belmemex_ts_user_test_location_by_user_g_ts_id")
        Return return_dataset.Tables("q_belmemex_ts_user_test_location_by_user_g_ts_id").Rows.Count
    End Function
    ''' <summary>
    ''' Reads user probes joined to their model and probe reference rows. The inner joins drop
    ''' probes with no matching model.lc_ts_tmp_id or ref_belmemex_probes row. STRUCTURE_ONLY keeps
    ''' the chosen column list and joins and only adds WHERE 1 = 2.
    ''' </summary>
    Public Function q_belmemex_ts_user_probe_by_model(ByVal sql_connection As SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_statement As String
        Dim where_clause As String = ""
        Dim nextParm As Integer
        Dim count_only As Boolean
        Dim temp_limit_zero As Boolean
        Dim max_records As Integer

        Dim number_parm_recs As Integer = UBound(sql_parameters)
        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim ret_cols As String
        Dim parm_name As String
        For nextParm = 0 To number_parm_recs
            If sql_parameters(nextParm, 1) <> "" Then
                parm_name = UCase(RTrim(sql_parameters(nextParm, 0)))
                Select Case parm_name
                    Case "COUNT_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(nextParm, 1) = 1 Then
                            temp_limit_zero = True
                        End If
                    ' The three model keys are matched after upper-casing but filter on model with
                    ' the column name as passed; for example, a model_id row at index 2 becomes a
                    ' model filter bound to @p2.
                    Case "MODEL_DB_SITE", "MODEL_DB_ID", "MODEL_ID"
                        where_clause = where_clause & " model." & QuoteColumnName(sql_parameters(nextParm, 0)) & "=@p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                    Case Else
                        ' Any other key filters ts_user_probe, so a column that exists only in
                        ' ref_belmemex_probes cannot be used as a filter here.
                        where_clause = where_clause & "ts_user_probe." & QuoteColumnName(sql_parameters(nextParm, 0)) & "=@p" & nextParm & " and "
                        cm.Parameters.AddWithValue("@p" & nextParm, sql_parameters(nextParm, 1))
                End Select
            End If
        Next

        ' The column list is chosen before STRUCTURE_ONLY is checked. STRUCTURE_ONLY with
        ' COUNT_ONLY therefore yields one row holding 0 and a return of 1, while STRUCTURE_ONLY
        ' alone yields an empty table with the return_columns columns.
        If count_only = True Then
            ret_cols = " count(*) "
        Else
            ret_cols = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql_statement = "SELECT " & ret_cols &
               " FROM ts_user_probe " &
                      "INNER JOIN model ON ts_user_probe.user_g_ts_id = model.lc_ts_tmp_id " &
                      "INNER JOIN ref_belmemex_probes ON ts_user_probe.probe_id = ref_belmemex_probes.probe_id "

        ' STRUCTURE_ONLY replaces the filter clause, and the filter parameters stay bound to the
        ' command but are not referenced in its text.
        If temp_limit_zero = True Then
            sql_statement = sql_statement & " where 1 = 2"
        Else
            If where_clause <> "" Then
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        cm.CommandText = sql_statement
        cm.Connection = sql_connection
        da.SelectCommand = cm
        ' max_records keeps its default of 0, which this Fill overload treats as no limit on the
        ' rows returned.
        da.Fill(return_dataset, 0, max_records, "q_belmemex_ts_user_probe_by_model")
        Return return_dataset.Tables("q_belmemex_ts_user_probe_by_model").Rows.Count
    End Function

End Class
End Namespace
