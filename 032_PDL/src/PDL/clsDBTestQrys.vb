' Builds and runs parameterised SELECT queries over the test-event, measurement and reference
' tables; each method fills a named table in the caller's DataSet and returns that table's row
' count. Every method takes the same path: walk the two-column sql_parameters array of name/value
' pairs, give recognised names special handling, and turn all other names into equality filters
' bound as @p<index>. It then takes the select list from _clsDBGlobs.BuildSelectColumns, attaches
' the filters and runs the command through a SqlDataAdapter on the given connection. The
' connection and DataSet belong to the caller, and these methods keep no state between calls.
Namespace PDL
Partial Public Class clsDBTestQrys
    ''' <summary>
    ''' Helper whose BuildSelectColumns turns return_columns into the select list of every query
    ''' here; each call passes an empty string as its second argument.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Returns one row per grouped section, test type, tech class and asset, holding the latest
    ''' gmt_event as MaxOfgmt_event. Because the filters land in HAVING, they act on whole groups
    ''' and cannot narrow the rows that MAX sees; the subquery form below does that. Any columns
    ''' requested through return_columns must appear in the GROUP BY list or be aggregates, or SQL
    ''' Server rejects the query.
    ''' </summary>
    Function q_belmemex_latest_tests_by_asset_id_0(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' build a query that returns a list of all tests on the given asset
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        ' sql_parameters is read as (row, 0) for the name and (row, 1) for the value. The row
        ' index names the bound parameter, so skipped rows leave gaps such as @p0 and @p2, but
        ' names never collide.
        For index = 0 To UBound(sql_parameters, 1)
            ' Rows with an empty value are ignored entirely, so a caller can pass a fixed
            ' parameter list and leave unused filters blank.
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    ' Recognised only so that it is not turned into a column filter; it changes
                    ' nothing in this query.
                    Case "COUNT_ONLY"
                    Case Else
                        ' These filters go into HAVING, which is applied after grouping. Only
                        ' BelmeMex_test_event columns in the GROUP BY list can be named, such as
                        ' asset_UUID, asset_org_site, test_type_id or belmemex_as_sect_id.
                        sql_where = sql_where & "BelmeMex_test_event." & sql_parameters(index, 0) & " = @p" & index & " and "
                        ' The name is written into the SQL text as a column and only the value is
                        ' bound. Each clause ends in ' and ' so the next one can follow it.
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        ' new query for Latest Tests by asset
        sql_select = "Select MAX(BelmeMex_test_event.gmt_event) as 'MaxOfgmt_event'," & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_as_sect_type INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id =ref_belmemex_sect_test_type.belmemex_as_sect_Id  INNER JOIN BelmeMex_test_event      INNER JOIN ref_belmemex_test_type ON BelmeMex_test_event.test_type_id = ref_belmemex_test_type.test_type_id " &
            "ON ref_belmemex_sect_test_type.test_type_id = BelmeMex_test_event.test_type_id AND ref_belmemex_sect_test_type.belmemex_as_sect_Id = BelmeMex_test_event.belmemex_as_sect_id INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id  INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " &
            "GROUP BY ref_belmemex_tech_class.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, " &
            "ref_belmemex_sect_test_type.test_ordering_seq, BelmeMex_test_event.test_type_id, ref_belmemex_sect_test_type.test_ordering_seq, " &
            "ref_belmemex_test_type.test_name, ref_BelmeMex_section.belmemex_as_sect_name, ref_belmemex_tech_class.name, BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID, ref_BelmeMex_tech_class.gmt_last_updated, ref_BelmeMex_tech_class.last_upd_db_site, ref_BelmeMex_tech_class.last_upd_db_id "

        ' In the FROM clause, BelmeMex_test_event is nested with ref_belmemex_test_type: the inner
        ' ON pairs them by test_type_id, and the outer ON then matches that pair to
        ' ref_belmemex_sect_test_type on both test type and section. Only events whose section and
        ' test combination is configured survive. With no filters, HAVING is omitted and every
        ' group is returned.
        If sql_where <> "" Then
            ' HAVING is appended after the GROUP BY that closes sql_select, which is the position
            ' SQL Server requires.
            sql_select = sql_select + " HAVING ( " & ClsUtil.removeLastAndORInString(sql_where) & ")"
        End If
        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd

        ' return_dataset must be supplied. Rows go into a table named
        ' q_belmemex_latest_tests_by_asset_id, which is created if absent; rows already in that
        ' table are kept and counted too.
        sql_adapter.Fill(return_dataset, "q_belmemex_latest_tests_by_asset_id")

        ' This method and the next fill the same table name, so calling both on one DataSet
        ' combines their rows.
        Return return_dataset.Tables("q_belmemex_latest_tests_by_asset_id").Rows.Count
    End Function

    ''' <summary>
    ''' Gives the same result shape as q_belmemex_latest_tests_by_asset_id_0, but the filters apply
    ''' to BelmeMex_test_event rows inside a subquery before grouping. Any column of that table can
    ''' therefore be filtered, and MAX only sees the events that pass.
    ''' </summary>
    Function q_belmemex_latest_tests_by_asset_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' build a query that returns a list of all tests on the given asset
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For index = 0 To UBound(sql_parameters, 1)
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"

                    ' Caps the events before MAX runs, which gives the latest test at or before
                    ' that moment. Example: a test with events at 10, 20 and 30 and a cap of 25
                    ' keeps 10 and 20 in the subquery, so MaxOfgmt_event is 20.
                    Case "MAXIMUM_GMT_EVENT"
                        sql_where = sql_where & "BelmeMex_test_event.gmt_event <= @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))

                    Case Else
                        ' Any other name becomes an equality test on that BelmeMex_test_event
                        ' column inside the subquery, where the table is still named in full.
                        sql_where = sql_where & "BelmeMex_test_event." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        ' new query for Latest Tests by asset
        sql_select = "Select MAX(t.gmt_event) as 'MaxOfgmt_event'," & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_as_sect_type INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id  INNER JOIN (   select * from BelmeMex_test_event "
        ' Outside the subquery BelmeMex_test_event is reachable only through alias t, so outer
        ' columns from it must be written as t.<column>. With no filters the subquery returns
        ' every test event.
        If sql_where <> "" Then
            ' The WHERE belongs to the subquery, so it must be added before the ') t' that closes
            ' it.
            sql_select = sql_select + " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If
        ' The joins and grouping mirror the HAVING version but read event columns through t. The
        ' GROUP BY still yields one row per section, test type, tech class and asset.
        sql_select = sql_select +
            " ) t ON ref_belmemex_sect_test_type.test_type_id = t.test_type_id AND ref_belmemex_sect_test_type.belmemex_as_sect_Id = t.belmemex_as_sect_id  INNER JOIN ref_belmemex_test_type " &
            "ON t.test_type_id = ref_belmemex_test_type.test_type_id  INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id  INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " &
            "and ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " &
            "GROUP BY ref_belmemex_tech_class.belmemex_tech_class_id, t.belmemex_as_sect_id, ref_belmemex_sect_test_type.test_ordering_seq, t.test_type_id, " &
            " ref_belmemex_sect_test_type.test_ordering_seq, ref_belmemex_test_type.test_name, ref_BelmeMex_section.belmemex_as_sect_name, ref_belmemex_tech_class.name, t.asset_org_site, " &
            " t.asset_UUID, ref_BelmeMex_tech_class.gmt_last_updated, ref_BelmeMex_tech_class.last_upd_db_site, ref_BelmeMex_tech_class.last_upd_db_id   "

        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd

        sql_adapter.Fill(return_dataset, "q_belmemex_latest_tests_by_asset_id")

        Return return_dataset.Tables("q_belmemex_latest_tests_by_asset_id").Rows.Count
    End Function

    ''' <summary>
    ''' Returns the configured test rows for specific test events, newest first, where each event is
    ''' picked by its gmt_event and test_type_id together. It uses the same nested join as the
    ''' latest-tests queries but without grouping, so one row comes back per matching event.
    ''' </summary>
    Function q_belmemex_tests_by_event_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' build a query that returns a list of all tests in the given event list
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For index = 0 To UBound(sql_parameters, 1)
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"
                    ' The value is a list of event,test_type pairs separated by semicolons.
                    ' Example: row 2 with value 'A,5;B,7' adds ((gmt_event = @ev2_0 and
                    ' test_type_id=@tt2_0) or (gmt_event = @ev2_1 and test_type_id=@tt2_1)) and,
                    ' binding A, 5, B and 7 as strings.
                    Case "INCLUDE_TEST_LIST"
                        'for each gmt_test_event, test_type_id pair in the list:
                        'parse event_string, test_type_string pair
                        Dim event_list As String = sql_parameters(index, 1).ToString
                        Dim list_array As String() = event_list.Split(New Char() {";"c})
                        ' Split always yields at least one element, so this test holds for any
                        ' non-empty value. The outer parentheses keep the ORs from mixing with the
                        ' other ANDed filters.
                        If (list_array.Length > 0) Then
                            sql_where = sql_where + "("
                            For jndex As Integer = 0 To list_array.Length - 1
                                ' Every segment must contain a comma. A segment without one,
                                ' including an empty segment after a trailing semicolon, makes
                                ' event_array(1) raise IndexOutOfRangeException.
                                Dim event_array As String() = list_array(jndex).Split(New Char() {","c})
                                sql_where = sql_where & "(BelmeMex_test_event.gmt_event = @ev" & index & "_" & jndex &
                                    " and BelmeMex_test_event.test_type_id=@tt" & index & "_" & jndex & ") "
                                ' Parameter names carry both the row index and the pair position,
                                ' so several list rows or pairs never reuse a name.
                                sql_cmd.Parameters.AddWithValue("@ev" & index & "_" & jndex, event_array(0))
                                sql_cmd.Parameters.AddWithValue("@tt" & index & "_" & jndex, event_array(1))
                                ' Only pairs before the last get ' or ', so the group ends without
                                ' a dangling connector before ') and '.
                                If jndex < list_array.Length - 1 Then
                                    sql_where = sql_where & " or "
                                End If
                            Next
                            sql_where = sql_where & ") and "
                        End If
                    Case Else
                        sql_where = sql_where & "BelmeMex_test_event." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        sql_select = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_as_sect_type INNER JOIN ref_belmemex_sect_test_type " &
            "ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id INNER JOIN BelmeMex_test_event " &
            "     INNER JOIN ref_belmemex_test_type ON BelmeMex_test_event.test_type_id = ref_belmemex_test_type.test_type_id " &
            " ON ref_belmemex_sect_test_type.test_type_id = BelmeMex_test_event.test_type_id AND ref_belmemex_sect_test_type.belmemex_as_sect_Id = " &
            "BelmeMex_test_event.belmemex_as_sect_id INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id " &
            " INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id "

        If sql_where <> "" Then
            ' The newest-first ordering is attached only together with WHERE, so a call with no
            ' filters returns every configured event row in no stated order.
            sql_select = sql_select + " where " & ClsUtil.removeLastAndORInString(sql_where) & " order by BelmeMex_test_event.gmt_event desc"
        End If

        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_tests_by_event_list")

        Return return_dataset.Tables("q_belmemex_tests_by_event_list").Rows.Count
    End Function

    ''' <summary>
    ''' Returns numeric measurement data joined to its location type, engineering unit and reference
    ''' unit, newest first; the result can optionally be limited to the last N rows or reduced to a
    ''' count. The LEFT JOIN keeps events that have no matching segment_on_site row, with nulls in
    ''' that table's columns.
    ''' </summary>
    Function q_belmemex_scalar_data(ByVal sql_connection As SqlClient.SqlConnection,
                                ByVal sql_parameters(,) As Object,
                                ByVal return_columns(,) As Object,
                                ByVal database_type As BELMEMEX_DatabaseType,
                                Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' build a query that returns a list of all scalar data within the given parameters
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean
        Dim row_count As Integer
        Dim last_flag As Boolean

        For index = 0 To UBound(sql_parameters, 1)
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"
                        ' Counting is turned on only by a value equal to 1. The flag is read
                        ' together with last_flag once the query text is finished.
                        If sql_parameters(index, 1) = 1 Then
                            count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' MIN_GMT_EVENT and MAX_GMT_EVENT give an inclusive range on
                        ' meas_event.gmt_event, and either may be given alone.
                        sql_where = sql_where & "meas_event.gmt_event >= @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                    Case "MAX_GMT_EVENT"
                        sql_where = sql_where & "meas_event.gmt_event <= @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                    Case "LAST_N_DATA"
                        ' The value must convert to Integer, or CType raises InvalidCastException.
                        ' It is not put into the SQL; instead it is passed to Fill as the maximum
                        ' number of records to load.
                        row_count = CType(sql_parameters(index, 1), Integer)
                        last_flag = True
                    Case Else
                        sql_where = sql_where & "meas_event." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        ' scalar data query
        sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM meas_event  " &
            "INNER JOIN mevent_num_data ON meas_event.meas_loc_site=mevent_num_data.meas_loc_site AND meas_event.meas_loc_UUID=mevent_num_data.meas_loc_UUID AND meas_event.gmt_event=mevent_num_data.gmt_event  " &
            "INNER JOIN meas_loc_type ON meas_event.ml_db_site=meas_loc_type.ml_db_site AND meas_event.ml_db_id=meas_loc_type.ml_db_id AND meas_event.ml_type_code=meas_loc_type.ml_type_code  " &
            "INNER JOIN eng_unit_type ON mevent_num_data.eu_db_site=eng_unit_type.eu_db_site AND mevent_num_data.eu_db_id=eng_unit_type.eu_db_id AND mevent_num_data.eu_type_code=eng_unit_type.eu_type_code  " &
            "INNER JOIN ref_unit_type ON eng_unit_type.ru_type_code=ref_unit_type.ru_type_code  " &
            "LEFT JOIN segment_on_site ON segment_on_site.segment_uuid=meas_event.segment_uuid "

        ' With no filters, neither ordering nor counting is applied: the unfiltered join is
        ' returned whole even when COUNT_ONLY is set.
        If sql_where <> "" Then
            sql_where = ClsUtil.removeLastAndORInString(sql_where)
            ' Not binds tighter than Or, so the full select is used unless COUNT_ONLY is set and
            ' LAST_N_DATA is not. When LAST_N_DATA is present, the count request is ignored.
            If Not count_only Or last_flag Then
                sql_select = sql_select + " where " & sql_where & " order by meas_event.gmt_event desc"
            Else
                ' The count query reads meas_event alone with none of the joins, which works
                ' because every filter clause here names a meas_event column. It returns a single
                ' row, so the method then returns 1, and the count itself is in that row's only
                ' column.
                sql_select = "Select count(*) from meas_event where " & sql_where
            End If
        End If

        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        ' Fill starts at record 0 and loads at most row_count records, where 0 means no limit.
        ' Example: a LAST_N_DATA of 5 with the newest-first order keeps the 5 most recent
        ' measurements; without it, row_count stays 0 and all rows load.
        sql_adapter.Fill(return_dataset, 0, row_count, "q_belmemex_scalar_data")

        Return return_dataset.Tables("q_belmemex_scalar_data").Rows.Count
    End Function

    ''' <summary>
    ''' Lists every test configured for an asset's type, by section and tech class. It starts from
    ''' the asset row and walks asset type, section type, section test type, test type, section and
    ''' tech class. No test events are read, so the result is the configured test list rather than
    ''' test results.
    ''' </summary>
    Function q_belmemex_tech_summary_by_asset_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' build a query that returns a list of all tests within the given test id, for the given asset
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean
        Dim all_tests As Boolean

        For index = 0 To UBound(sql_parameters, 1)
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(index, 1) = 1 Then
                            count_only = True
                        End If
                    Case "IS_ALL_TESTS"
                        If sql_parameters(index, 1) = 1 Then
                            all_tests = True
                        End If
                    ' Section and tech class filters compare columns of
                    ' ref_belmemex_sect_test_type. The caller's spelling of the name goes into the
                    ' SQL; only the match here ignores case and trailing spaces.
                    Case "BELMEMEX_AS_SECT_ID", "BELMEMEX_TECH_CLASS_ID"
                        sql_where = sql_where & "ref_belmemex_sect_test_type." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                    Case Else
                        ' Any other name is taken as a column of the asset table.
                        sql_where = sql_where & "asset." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        ' technology summary by asset id query
        sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset " &
            "INNER JOIN ref_belmemex_asset_type ON (asset.as_type_code = ref_belmemex_asset_type.as_type_code) AND (asset.as_db_id = ref_belmemex_asset_type.as_db_id) AND (asset.as_db_site = ref_belmemex_asset_type.as_db_site) " &
            "INNER JOIN ref_belmemex_as_sect_type ON ref_belmemex_as_sect_type.belmemex_as_type_id = ref_belmemex_asset_type.belmemex_as_type_id " &
            "INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id " &
            "INNER JOIN ref_belmemex_test_type ON ref_belmemex_sect_test_type.test_type_id = ref_belmemex_test_type.test_type_id " &
            "INNER JOIN ref_belmemex_section ON ref_belmemex_as_sect_type.ref_belmemex_as_sect_id = ref_belmemex_section.ref_belmemex_as_sect_id " &
            "INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id "

        If sql_where <> "" Then
            sql_select = sql_select + " where " & ClsUtil.removeLastAndORInString(sql_where)

            ' Unless IS_ALL_TESTS is 1, tests with a test_ordering_seq of zero or less are left
            ' out. This filter and the ORDER BY exist only when some filter was given, so an
            ' unfiltered call returns all tests, unordered.
            If Not all_tests Then
                sql_select = sql_select & " and ref_belmemex_sect_test_type.test_ordering_seq > 0"
            End If
            ' Rows come grouped by tech class, then in section order, then in test order within
            ' each section.
            sql_select = sql_select & " ORDER BY ref_belmemex_sect_test_type.belmemex_tech_class_id, ref_belmemex_sect_test_type.section_ordering_seq, ref_belmemex_sect_test_type.test_ordering_seq"
        End If

        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_tech_summary_by_asset_id")

        Return return_dataset.Tables("q_belmemex_tech_summary_by_asset_id").Rows.Count
    End Function

    ''' <summary>
    ''' Gives the same configured-test listing as q_belmemex_tech_summary_by_asset_id, but starts
    ''' from the asset type itself, so no asset row is needed.
    ''' </summary>
    Function q_belmemex_tech_summary_by_asset_type(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' build a query that returns a list of all tests within the given test id, for the given asset type
        Dim index As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_select As String
        Dim sql_where As String = ""
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean
        Dim all_tests As Boolean

        For index = 0 To UBound(sql_parameters, 1)
            If sql_parameters(index, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(index, 1) = 1 Then
                            count_only = True
                        End If
                    Case "IS_ALL_TESTS"
                        If sql_parameters(index, 1) = 1 Then
                            all_tests = True
                        End If
                    Case "BELMEMEX_AS_SECT_ID", "BELMEMEX_TECH_CLASS_ID"
                        sql_where = sql_where & "ref_belmemex_sect_test_type." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                    Case Else
                        ' Any name other than section or tech class is taken as a column of
                        ' ref_belmemex_asset_type.
                        sql_where = sql_where & "ref_belmemex_asset_type." & sql_parameters(index, 0) & " = @p" & index & " and "
                        sql_cmd.Parameters.AddWithValue("@p" & index, sql_parameters(index, 1))
                End Select
            End If
        Next index

        ' technology summary by asset type query
        sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_as_sect_type " &
            "INNER JOIN ref_belmemex_asset_type ON ref_belmemex_as_sect_type.belmemex_as_type_id = ref_belmemex_asset_type.belmemex_as_type_id  " &
            "INNER JOIN ref_belmemex_section ON ref_belmemex_as_sect_type.ref_belmemex_as_sect_id = ref_belmemex_section.ref_belmemex_as_sect_id " &
            "INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id " &
            "INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id " &
            "INNER JOIN ref_belmemex_test_type ON ref_belmemex_sect_test_type.test_type_id = ref_belmemex_test_type.test_type_id "
        ' IS_ALL_TESTS, the test_ordering_seq > 0 rule and the ordering behave as in the asset-id
        ' version, and likewise apply only when a filter was given.
        If sql_where <> "" Then
            sql_select = sql_select + " where " & ClsUtil.removeLastAndORInString(sql_where)

            If Not all_tests Then
                sql_select = sql_select & " and ref_belmemex_sect_test_type.test_ordering_seq > 0 "
            End If
            sql_select = sql_select & " ORDER BY ref_belmemex_sect_test_type.belmemex_tech_class_id, ref_belmemex_sect_test_type.section_ordering_seq, ref_belmemex_sect_test_type.test_ordering_seq"
        End If

        sql_cmd.CommandText = sql_select
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_tech_summary_by_asset_type")

        Return return_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Rows.Count
    End Function

End Class
End Namespace
