Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' Performs a query based on the specified parameters and returns the associated values.
    ''' Valid parameters for this query are:
    ''' EVENT_ID (replaces test_event_pk) (optional),
    ''' BELMEMEX_AS_SECT_ID (optional), BELMEMEX_TECH_CLASS_ID (optional),
    ''' TEST_TYPE_ID (replaces test_type_num) (optional), MIN_GMT_EVENT
    ''' (optional), MAX_GMT_EVENT (optional)
    ''' </summary>
    ''' <param name="sql_connection">SqlConnection: required, pre-opened connection to SQL database.</param>
    ''' <param name="sql_parameters">Array: in the form (parameter, parameter value)... or nothing
    ''' (all parameters are optional)
    ''' </param>
    ''' <param name="return_columns">Array: in the form (Table name, column name) indicating the columns
    ''' to return in the results</param>
    ''' <returns>Integer: status:
    ''' Null reference exception: Invalid SQLConnection parameter 
    ''' >=0:  number of data values</returns>

    Public Function q_belmemex_test_event_by_segment(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
        ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim max_events As Integer
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim limit_data_flag As Boolean
        Dim count_only As Boolean

        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim p As Integer

        ' Each row p is one (name, value) pair, and p also numbers its SQL placeholder (@p0, @p1,
        ' ...). A name given twice therefore adds two independent conditions, both ANDed.
        For p = 0 To If(sql_parameters Is Nothing, -1, UBound(sql_parameters))

            ' A pair whose value is an empty string is skipped entirely, so it adds no condition
            ' and no placeholder.
            If CStr(sql_parameters(p, 1)) <> "" Then
                ' Names match case-insensitively with trailing spaces ignored. Leading spaces are
                ' not trimmed, so " MIN_GMT_EVENT" falls through to Case Else.
                Select Case UCase(RTrim(sql_parameters(p, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(p, 1) = 1 Then
                            count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        sql_where &= ("BelmeMex_test_event.gmt_event >= @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))

                    Case "MAX_GMT_EVENT"
                        sql_where &= ("BelmeMex_test_event.gmt_event <= @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))

                    ' The value is converted to Integer here; a non-numeric value throws. It is
                    ' applied later as Fill's maxRecords.
                    Case "LAST_N_DATA"
                        limit_data_flag = True
                        max_events = sql_parameters(p, 1)

                    Case "SEGMENT_SITE"
                        sql_where &= ("segment_on_site.site_code = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))

                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        sql_where &= ("asset_on_segment." & sql_parameters(p, 0) & " = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                    Case "BASELINE"
                        If sql_parameters(p, 1) = 0 Then
                        End If
                    Case Else
                        ' Any name not listed above becomes an equality test on a BelmeMex_test_event
                        ' column. The name is bracket-quoted, so it always stays a single
                        ' identifier.
                        sql_where &= ("BelmeMex_test_event." & QuoteColumnName(sql_parameters(p, 0)) & " = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                End Select
            End If
        Next
        ' The INNER joins drop events with no segment or tech class row, and an event linked to
        ' several segments appears once per segment. Only the test-location and site joins are
        ' outer. A SEGMENT_SITE filter still drops events with no site row, because NULL never
        ' equals the value.
        sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                         " FROM BelmeMex_test_event " &
                         "INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID " &
                         "INNER JOIN ref_belmemex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id " &
                         " LEFT OUTER JOIN BelmeMex_test_loc_items ON BelmeMex_test_event.test_loc_item_id = BelmeMex_test_loc_items.Test_Loc_Item_ID " &
                         "LEFT OUTER JOIN ref_BelmeMex_test_loc_type ON BelmeMex_test_loc_items.Test_Loc_Type_ID = ref_BelmeMex_test_loc_type.test_loc_type_id" &
                         " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "


        If sql_where <> "" Then
            sql_select &= " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If
        ' ORDER BY is appended whether or not a filter was added, so LAST_N_DATA caps an ordered
        ' set of rows.
        sql_select &= " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, " &
                         "BelmeMex_test_event.belmemex_as_sect_id, " &
                         "BelmeMex_test_event.test_type_id, " &
                         "BelmeMex_test_event.gmt_event DESC"

        sql_command.CommandText = sql_select
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command

        ' A new dataset is used when none is supplied. A maxRecords of 0, which
        ' applies when LAST_N_DATA is absent, means no row limit. Otherwise the server still runs
        ' the full query and the adapter stops after N rows.
        If return_dataset Is Nothing Then return_dataset = New DataSet
        Call sql_adapter.Fill(return_dataset, 0, max_events, "q_belmemex_test_event_by_segment")
        ' If the dataset already holds a table of this name, Fill adds rows to it, and this count
        ' includes those earlier rows.
        Return return_dataset.Tables("q_belmemex_test_event_by_segment").Rows.Count
    End Function

    ''' <summary>
    ''' Performs a query based on the specified parameters and returns the associated values.
    ''' Valid parameters for this query are:
    ''' EVENT_ID (replaces test_event_pk) (optional),
    ''' BELMEMEX_AS_SECT_ID (optional), BELMEMEX_TECH_CLASS_ID (optional),
    ''' TEST_TYPE_ID (replaces test_type_num) (optional), MIN_GMT_EVENT
    ''' (optional), MAX_GMT_EVENT (optional)
    ''' </summary>
    ''' <param name="sql_connection">SqlConnection: required, pre-opened connection to SQL database.</param>
    ''' <param name="sql_parameters">Array: in the form (parameter, parameter value)... or nothing
    ''' (all parameters are optional)
    ''' </param>
    ''' <param name="return_columns">Array: in the form (Table name, column name) indicating the columns
    ''' to return in the results</param>
    ''' <returns>Integer: status:
    ''' Null reference exception: Invalid SQLConnection parameter 
    ''' >=0:  Number of events</returns>

    Public Function q_belmemex_test_event_chr_data_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
        ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim limit_clause As Integer
        Dim count_only As Boolean

        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim p As Integer
        For p = 0 To If(sql_parameters Is Nothing, -1, UBound(sql_parameters))

            If CStr(sql_parameters(p, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(p, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(p, 1) = 1 Then
                            count_only = True
                        End If
                    Case Else
                        ' Every filter here is an equality test on a ref_belmemex_test_event_chr_prop
                        ' column; no names are special-cased.
                        sql_where &= ("ref_belmemex_test_event_chr_prop." & QuoteColumnName(sql_parameters(p, 0)) & " = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                End Select
            End If
        Next
        ' Both joins use composite keys. A property row whose measurement location or unit type
        ' has no exact match is dropped.
        sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                         " FROM ref_belmemex_test_event_chr_prop " &
                         "INNER JOIN ref_belmemex_meas_loc ON ref_belmemex_test_event_chr_prop.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id " &
                         "AND ref_belmemex_test_event_chr_prop.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id " &
                         "INNER JOIN eng_unit_type ON ref_belmemex_meas_loc.eu_type_code = eng_unit_type.eu_type_code " &
                         "AND ref_belmemex_meas_loc.eu_db_id = eng_unit_type.eu_db_id " &
                         "AND ref_belmemex_meas_loc.eu_db_site = eng_unit_type.eu_db_site"
        If sql_where <> "" Then
            sql_select &= (" where " & ClsUtil.removeLastAndORInString(sql_where))
        End If

        sql_command.CommandText = sql_select
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command

        ' limit_clause is never assigned, so it stays 0 and Fill reads every row.
        If return_dataset Is Nothing Then return_dataset = New DataSet
        Call sql_adapter.Fill(return_dataset, 0, limit_clause, "q_belmemex_test_event_chr_data_tmp")
        Return return_dataset.Tables("q_belmemex_test_event_chr_data_tmp").Rows.Count
    End Function

    ''' <summary>
    ''' Performs a query based on the specified parameters and returns the associated values.
    ''' Valid parameters for this query are
    ''' EVENT_ID, BELMEMEX_AS_SECT_ID
    ''' BELMEMEX_TECH_CLASS_ID , TEST_TYPE_ID, MIN_GMT_EVENT, MAX_GMT_EVENT
    ''' </summary>
    ''' <param name="sql_connection">SqlConnection: required, pre-opened connection to SQL database.</param>
    ''' <param name="sql_parameters">Array: in the form (parameter, parameter value)... or nothing
    ''' (all parameters are optional)
    ''' </param>
    ''' <param name="return_columns">Array: in the form (Table name, column name) indicating the columns
    ''' to return in the results</param>
    ''' <returns>Integer: status:
    ''' >=0:  number of data values
    ''' </returns>
    Public Function q_belmemex_test_event_num_data(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
        ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim count_only As Boolean
        Dim show_all_data As Boolean
        Dim gmt_range_at As Integer = -1

        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim p As Integer
        For p = 0 To If(sql_parameters Is Nothing, -1, UBound(sql_parameters))

            If CStr(sql_parameters(p, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(p, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(p, 1) = 1 Then
                            count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = sql_where.Length
                        sql_where &= ("BelmeMex_test_event_num_data.gmt_event >=@p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                    Case "MAX_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = sql_where.Length
                        sql_where &= ("BelmeMex_test_event_num_data.gmt_event <= @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                    ' A value of 1 excludes measurement_source 3, and any other non-empty value
                    ' keeps only source 3. Num-data rows with no matching event have a NULL source
                    ' and fail both tests.
                    Case "NON_EAC_TESTS"
                        If sql_parameters(p, 1) = 1 Then
                            sql_where = sql_where & "BelmeMex_test_event.measurement_source != 3 and "
                        Else
                            sql_where = sql_where & "BelmeMex_test_event.measurement_source = 3 and "
                        End If
                    ' This filter can combine with NON_EAC_TESTS. For example, NON_EAC_TESTS=1
                    ' with SOURCE_FILTER=1 yields no rows. Values other than "0", "1" and "2" add
                    ' nothing.
                    Case "SOURCE_FILTER"
                        Select Case sql_parameters(p, 1)
                            Case "0"
                                'do not filter
                            Case "1"
                                sql_where = sql_where & "BelmeMex_test_event.measurement_source = 3 and "
                            Case "2"
                                sql_where = sql_where & "BelmeMex_test_event.measurement_source != 3 and "
                        End Select
                    ' The list is ORed onto the date range that precedes it in the array. For
                    ' example, ASSET_UUID, MIN_GMT_EVENT, this list of two values, then
                    ' LC_TEST_STATUS gives "asset = @p0 and (gmt >= @p1 or gmt in (@p2_0,@p2_1))
                    ' and status = @p3". With no range before it, only the listed events pass.
                    Case "ADDITIONAL_GMT_EVENT_LIST"
                        Dim events() As String = sql_parameters(p, 1).ToString.Split(",")
                        If events.Length > 0 Then
                            ' The list widens only the date range; the other filters hold for it too.
                            sql_where = sql_where.Insert(If(gmt_range_at < 0, sql_where.Length, gmt_range_at), "(")
                            If sql_where.EndsWith("and ") Then
                                sql_where = ClsUtil.removeLastAndORInString(sql_where)
                                sql_where += " or "
                            End If
                            sql_where += "BelmeMex_test_event.gmt_event in ("
                            For i As Integer = 0 To events.Length - 1
                                ' Placeholders such as @p3_0 cannot collide with single-value
                                ' names such as @p30. Each list value is bound as a string, spaces
                                ' included.
                                sql_where &= "@p" & p & "_" & i
                                sql_command.Parameters.AddWithValue("@p" & p & "_" & i, events(i))
                                If i < events.Length - 1 Then
                                    sql_where &= ","
                                End If
                            Next
                            sql_where &= ")) and  "
                        End If
                    Case "LC_TEST_STATUS"
                        sql_where &= ("BelmeMex_test_event.lc_test_status = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                    ' Unless SHOW_ALL is 1, only properties with ordering_seq > 0 are returned.
                    ' Rows where it is NULL or zero are hidden.
                    Case "SHOW_ALL"
                        If sql_parameters(p, 1) = 1 Then
                            show_all_data = True
                        Else
                            show_all_data = False
                        End If
                    Case "BELMEMEX_MLOC_TYPE_ID"
                        sql_where &= ("ref_BelmeMex_meas_loc." & sql_parameters(p, 0) & " = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                    Case Else
                        sql_where &= ("BelmeMex_test_event_num_data." & QuoteColumnName(sql_parameters(p, 0)) & " = @p" & p & " and ")
                        sql_command.Parameters.AddWithValue("@p" & p, sql_parameters(p, 1))
                End Select
            End If
        Next

        ' A count counts the rows of this same select (see below).
        ' DISTINCT collapses duplicate rows produced by the joins. The ts_setup / nc_type /
        ' list_values chain is right-outer-joined to the nested num_data join, so a value with
        ' no matching list entry still appears, with NULLs in those columns.
        sql_select = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                      " FROM ref_BelmeMex_ts_setup INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id INNER JOIN ref_BelmeMex_ts_list_values ON ref_BelmeMex_ts_setup.ts_list_id = ref_BelmeMex_ts_list_values.ts_list_id RIGHT OUTER JOIN BelmeMex_test_event_num_data " &
                                 "     INNER JOIN ref_BelmeMex_meas_loc ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id       INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id ON ref_BelmeMex_ts_list_values.ts_list_value = BelmeMex_test_event_num_data.data_value And ref_BelmeMex_ts_setup.test_type_id = BelmeMex_test_event_num_data.test_type_id And " &
                                 "   ref_BelmeMex_ts_setup.belmemex_as_sect_id = BelmeMex_test_event_num_data.belmemex_as_sect_id AND ref_BelmeMex_ts_nc_type.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id INNER JOIN ref_BelmeMex_test_event_num_prop ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_test_event_num_prop.belmemex_mloc_id AND     BelmeMex_test_event_num_data.test_type_id = ref_BelmeMex_test_event_num_prop.test_type_id And BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_test_event_num_prop.belmemex_as_sect_id " &
                                 " INNER JOIN eng_unit_type ON BelmeMex_test_event_num_data.eu_db_site = eng_unit_type.eu_db_site AND BelmeMex_test_event_num_data.eu_db_id = eng_unit_type.eu_db_id AND BelmeMex_test_event_num_data.eu_type_code = eng_unit_type.eu_type_code left join BelmeMex_test_event on  BelmeMex_test_event_num_data.gmt_event= BelmeMex_test_event.gmt_event and BelmeMex_test_event_num_data.test_type_id= BelmeMex_test_event.test_type_id  and BelmeMex_test_event_num_data.belmemex_as_sect_id= BelmeMex_test_event.belmemex_as_sect_id and       BelmeMex_test_event_num_data.asset_uuid= BelmeMex_test_event.asset_uuid "

        If sql_where <> "" Then
            sql_select &= (" where " & ClsUtil.removeLastAndORInString(sql_where))
        End If

        If show_all_data = False Then
            ' This check is case-sensitive and scans the whole statement. It holds only while no
            ' selected table or column name contains "where".
            If sql_select.Contains("where") Then
                sql_select &= " and "
            Else
                sql_select &= " where "
            End If
            sql_select &= " ref_BelmeMex_test_event_num_prop.ordering_seq > 0 "
        End If

        If Not count_only Then
            sql_select = sql_select & " ORDER BY BelmeMex_test_event_num_data.gmt_event DESC, ref_belmemex_test_event_num_prop.ordering_seq"
        Else
            sql_select = "Select count(*) FROM (" & sql_select & ") counted_num_data"
        End If
        sql_command.CommandText = sql_select
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        If return_dataset Is Nothing Then return_dataset = New DataSet
        sql_adapter.Fill(return_dataset, "q_belmemex_test_event_num_data")
        Return return_dataset.Tables("q_belmemex_test_event_num_data").Rows.Count
    End Function



End Class
End Namespace
