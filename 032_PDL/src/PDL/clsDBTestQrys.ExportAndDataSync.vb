' Builds and runs parameterized SELECT statements against SQL Server for test events, numeric
' readings, measurement events and measurement locations, filling a caller-supplied DataSet with
' one named table per query. Every query method follows the same path: it walks a two-column array
' of key/value pairs, turns reserved keys into special clauses or modes and every other key into a
' bracket-quoted column equality, and binds each value through AddSqlValueParameter so the
' statement text holds only placeholders. The clauses are joined into a WHERE (or HAVING) string,
' the column list comes from _clsDBGlobs.BuildSelectColumns, and a SqlDataAdapter fills the result
' table. Each method creates its own SqlCommand, so parameter numbering restarts at @p0 on every
' call.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' Makes a caller-supplied key usable as a column name by trimming surrounding spaces, wrapping
    ''' the text in square brackets and doubling any ']' inside so it cannot end the bracket early.
    ''' For example, "gmt event" becomes "[gmt event]" and "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteSqlIdentifier(ByVal name As Object) As String
        Return "[" & Trim(CStr(name)).Replace("]", "]]") & "]"
    End Function

    Private Shared Function AddSqlValueParameter(ByVal sql_command As SqlCommand, ByVal value As Object) As String
        Dim parameter_name As String = "@p" & sql_command.Parameters.Count
        sql_command.Parameters.AddWithValue(parameter_name, CStr(value))
        Return parameter_name
    End Function

    ''' <summary>
    ''' Reads BelmeMex_test_event rows filtered by the pairs in sql_parameters, where column 0 holds
    ''' the key and column 1 the value, and returns the number of rows in the filled table.
    ''' return_dataset must be supplied, because the rows are filled into it under this method's own
    ''' name.
    ''' </summary>
    Function q_belmemex_test_event_export_table_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim parameter_string As String = ""
        Dim column_string As String
        Dim max_rows As Integer
        Dim order_bycols_string As String
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            ' Pairs whose value is empty are ignored entirely, so a caller can leave a filter slot
            ' blank to switch it off. This also applies to COUNT_ONLY.
            If sql_parameters(I, 1) <> "" Then
                ' Keys match case-insensitively and trailing spaces are ignored, so "count_only "
                ' selects the same branch as "COUNT_ONLY".
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        ' The value is compared numerically with 1, so "1" or 1 turns on count
                        ' mode, and any other number leaves the normal column list in place.
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' Both date bounds can be given to form a range, and each becomes its own
                        ' parameter. With no earlier pairs, a minimum and a maximum give
                        ' "gmt_event >= @p0 and gmt_event <= @p1".
                        parameter_string = parameter_string & "BelmeMex_test_event.gmt_event >= " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    Case "MAX_GMT_EVENT"
                        parameter_string = parameter_string & "BelmeMex_test_event.gmt_event <= " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    Case Else
                        ' Any other key is taken as a column of BelmeMex_test_event and matched
                        ' for equality. A key that names no such column makes the statement fail
                        ' when Fill runs it, not here.
                        parameter_string = parameter_string & "BelmeMex_test_event." & QuoteSqlIdentifier(sql_parameters(I, 0)) & "=" & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        order_bycols_string = ""
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            ' In count mode the ORDER BY stays empty, because SQL Server rejects sorting a bare
            ' count(*) query by columns outside an aggregate.
            column_string = " count(*) "
        Else
            column_string = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            ' Rows come out grouped by tech class, section and test type, with the newest event
            ' first within each group.
            order_bycols_string = " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
        End If
        sql_string = "SELECT " + column_string + " FROM BelmeMex_test_event "

        'add the parameters
        If parameter_string <> "" Then
            ' Every clause was built with a trailing " and ", so the joined string is passed
            ' through ClsUtil.removeLastAndORInString before it follows WHERE.
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(parameter_string)
        End If
        'add the order by if any
        sql_string += order_bycols_string
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' max_rows is never assigned and stays 0, which Fill treats as no limit, so every matching
        ' row is loaded. The starting record of 0 skips none. If the named table already exists in
        ' the DataSet, Fill adds the new rows to it, and the returned count then includes the rows
        ' already there.
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_test_event_export_table_by_asset")
        ' In count mode the table holds a single row whose only column is the count. The return
        ' value is then 1, and the count itself must be read from the table.
        Return return_dataset.Tables("q_belmemex_test_event_export_table_by_asset").Rows.Count
    End Function

    ''' <summary>
    ''' Works like the export above but reads belmemex_test_event_num_data, with the same filter
    ''' keys qualified by that table. Its ORDER BY starts at the section and leaves out the tech
    ''' class.
    ''' </summary>
    Function q_belmemex_test_event_num_data_export_table_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim parameter_string As String = ""
        Dim column_string As String
        Dim max_rows As Integer
        Dim order_bycols_string As String
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            If sql_parameters(I, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        parameter_string = parameter_string & "belmemex_test_event_num_data.gmt_event >= " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    Case "MAX_GMT_EVENT"
                        parameter_string = parameter_string & "belmemex_test_event_num_data.gmt_event <= " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    Case Else
                        parameter_string = parameter_string & "belmemex_test_event_num_data." & QuoteSqlIdentifier(sql_parameters(I, 0)) & "=" & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        order_bycols_string = ""
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            column_string = " count(*) "
        Else
            column_string = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            order_bycols_string = " ORDER BY belmemex_test_event_num_data.belmemex_as_sect_id, belmemex_test_event_num_data.test_type_id, belmemex_test_event_num_data.gmt_event DESC"
        End If
        sql_string = "SELECT " + column_string + " FROM belmemex_test_event_num_data "

        'add the parameters
        If parameter_string <> "" Then
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(parameter_string)
        End If
        'add the order by if any
        sql_string += order_bycols_string
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' Results go to a table named after this method, apart from the test event export's table,
        ' so both exports can be filled into one DataSet.
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_test_event_num_data_export_table_by_asset")
        Return return_dataset.Tables("q_belmemex_test_event_num_data_export_table_by_asset").Rows.Count
    End Function

    ''' <summary>
    ''' For each group of test event, test type, section and tech class details, returns the latest
    ''' gmt_last_updated of the matching test events as MaxOfgmt_last_updated, alongside the
    ''' requested columns. This method takes no database_type argument and has no count mode.
    ''' </summary>
    Function q_belmemex_latest_gmt_updated_test_events_by_asset_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim parameter_string As String = ""
        Dim column_string As String

        'insert parameters into the command object
        For I As Integer = 0 To UBound(sql_parameters, 1)
            ' COUNT_ONLY is matched and then ignored here, so passing it neither adds a filter nor
            ' changes the columns.
            Select Case UCase(RTrim(sql_parameters(I, 0)))
                Case "COUNT_ONLY"
                Case Else
                    ' The empty-value check sits inside the Else branch here, so an empty value on
                    ' any other key simply adds no condition.
                    If sql_parameters(I, 1) <> "" Then
                        parameter_string = parameter_string & "BelmeMex_test_event." & QuoteSqlIdentifier(sql_parameters(I, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    End If
            End Select
        Next I

        ' No ORDER BY is added below, so the row order is whatever SQL Server returns for the
        ' grouping.
        column_string = _clsDBGlobs.BuildSelectColumns(return_columns, "")


        ' Filters go into HAVING, not WHERE, so each key must name a BelmeMex_test_event column
        ' that is in the GROUP BY list. return_columns must likewise be grouped columns or
        ' aggregates. At least one non-empty filter is needed, or the statement ends in "HAVING
        ' ()", which SQL Server rejects. The nested INNER JOIN first pairs BelmeMex_test_event with
        ' ref_belmemex_test_type. Its outer ON clause then ties that pair to
        ' ref_belmemex_sect_test_type on both test type and section.
        sql_string = "Select MAX(BelmeMex_test_event.gmt_last_updated) as 'MaxOfgmt_last_updated'," + column_string _
      + " FROM ref_belmemex_as_sect_type INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id " _
      + "INNER JOIN BelmeMex_test_event      INNER JOIN ref_belmemex_test_type ON BelmeMex_test_event.test_type_id = ref_belmemex_test_type.test_type_id " _
      + "ON ref_belmemex_sect_test_type.test_type_id = BelmeMex_test_event.test_type_id AND ref_belmemex_sect_test_type.belmemex_as_sect_Id = BelmeMex_test_event.belmemex_as_sect_id " _
      + "INNER JOIN ref_belmemex_tech_class ON ref_belmemex_sect_test_type.belmemex_tech_class_id =ref_belmemex_tech_class.belmemex_tech_class_id   " _
      + "INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " _
      + "GROUP BY ref_belmemex_tech_class.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, " _
      + "ref_belmemex_sect_test_type.test_ordering_seq, BelmeMex_test_event.test_type_id, " _
      + "ref_belmemex_sect_test_type.test_ordering_seq, ref_belmemex_test_type.test_name, " _
      + "ref_BelmeMex_section.belmemex_as_sect_name, ref_belmemex_tech_class.name, BelmeMex_test_event.asset_org_site, " _
      + "BelmeMex_test_event.asset_UUID, ref_BelmeMex_tech_class.gmt_last_updated, " _
      + "ref_BelmeMex_tech_class.last_upd_db_site, ref_BelmeMex_tech_class.last_upd_db_id," _
      + "BelmeMex_test_event.lc_IsPending, " _
      + "belmemex_test_event.lc_test_status,belmemex_test_event.measurement_source," _
      + "belmemex_test_event.raw_data_file_location, " _
      + "belmemex_test_event.eac_agent_uuid,belmemex_test_event.eam_test_queue_type,ref_BelmeMex_sect_test_type.test_ordering_seq, " _
      + "ref_BelmeMex_section.belmemex_as_sect_name " _
      + "HAVING (" + ClsUtil.removeLastAndORInString(parameter_string) + ")"
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' This Fill overload takes no row-limit arguments and loads every grouped row.
        data_adapter.Fill(return_dataset, "q_belmemex_latest_gmt_updated_test_events_by_asset_id")
        ' The count is the number of groups returned: one per distinct combination of the GROUP BY
        ' columns that passes the HAVING filter.
        Return return_dataset.Tables("q_belmemex_latest_gmt_updated_test_events_by_asset_id").Rows.Count
    End Function


    ''' <summary>
    ''' Reads BelmeMex_test_event for data synchronisation and returns the row count of the filled
    ''' table. It adds keys for baseline, pending and a multi-entry test-type/section filter. The
    ''' normal column list comes from a left join to ref_BelmeMex_test_type, so test type columns
    ''' can be requested and events without a matching type still appear.
    ''' </summary>
    Function q_belmemex_test_event_by_asset_for_datasync(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String = ""
        Dim conditional_string As String = ""
        Dim max_rows As Integer
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            If sql_parameters(I, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If
                    Case "BASELINE_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            If conditional_string <> "" Then
                                conditional_string += " and "
                            End If
                            ' The baseline filter binds the key's own value, which has just
                            ' compared equal to 1, so it selects rows whose baseline equals that
                            ' value.
                            conditional_string = conditional_string & " BelmeMex_test_event.baseline = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " "
                        End If
                    ' This key is accepted and adds nothing to the query. Without this branch it
                    ' would fall to Case Else and be treated as a column name.
                    Case "GET_TEST_EVENT_RAW_DATA"

                    Case "PENDING_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            If conditional_string <> "" Then
                                conditional_string += " and "
                            End If
                            ' Pending means any of the three lc_IsPending codes 1, 2 or 3, which
                            ' are written into the SQL directly rather than bound as parameters.
                            conditional_string += " BelmeMex_test_event.lc_IsPending in (1,2,3) "
                        End If
                    Case "FILTER_LIST"
                        'filter listing is assumed  to be a char delimited listing of search parameters. Each set of search parameters is delimited by a ';' and each parameter within a set is delimited by a '+'
                        'search parameter structure: test_type_id+belmemex_as_sect_id+(optional)min_gmt+(optional)max_gmt
                        Dim splchar() As Char = {";"}
                        ' Each ';'-separated entry is handled in turn below and contributes one OR
                        ' branch inside a single bracketed group.
                        Dim param_array() As String = sql_parameters(I, 1).ToString.Split(splchar)
                        conditional_string += "( "
                        For J As Integer = 0 To param_array.Length - 1
                            Dim filter_param_array() As String
                            Dim splpchar() As Char = {"+"}

                            ' parse the filter parameters.
                            filter_param_array = param_array(J).Split(splpchar)
                            ' Each entry needs at least three '+' parts, because part 2 is read
                            ' without a length check. An entry such as "5+12", or the empty entry
                            ' left by a trailing ';', throws IndexOutOfRangeException. With no
                            ' earlier parameters, "5+12+;7+3+t1+t2" gives ( (test_type_id = @p0
                            ' and belmemex_as_sect_id = @p1 ) or (test_type_id = @p2 and
                            ' belmemex_as_sect_id = @p3 and gmt_event >= @p4 and gmt_event <= @p5 )
                            ' ).
                            conditional_string += " (BelmeMex_test_event.test_type_id = " + AddSqlValueParameter(sql_command, filter_param_array(0)) + " and BelmeMex_test_event.belmemex_as_sect_id = " + AddSqlValueParameter(sql_command, filter_param_array(1)) + " "
                            ' An empty third part leaves off the lower time bound, so "5+12+"
                            ' filters on test type and section alone.
                            If filter_param_array(2) <> "" Then
                                conditional_string += "and BelmeMex_test_event.gmt_event >= " + AddSqlValueParameter(sql_command, filter_param_array(2)) + " "
                            End If
                            ' A fourth part is optional, and when present it adds the upper time
                            ' bound.
                            If filter_param_array.Length > 3 Then
                                conditional_string += "and BelmeMex_test_event.gmt_event <= " + AddSqlValueParameter(sql_command, filter_param_array(3)) + " "
                            End If
                            conditional_string += ") "
                            ' " or " goes only between entries, never after the last one, so the
                            ' group closes directly with ") ".
                            If J < param_array.Length - 1 Then
                                conditional_string += " or "
                            End If
                        Next
                        conditional_string += ") "


                    Case Else
                        ' Other keys become equality tests on BelmeMex_test_event columns, each
                        ' ending in " and " as in the export queries.
                        conditional_string = conditional_string & "BelmeMex_test_event." & QuoteSqlIdentifier(sql_parameters(I, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            ' The count query reads BelmeMex_test_event alone. Every filter above is qualified
            ' with that table, so the same WHERE fits both this form and the joined one.
            sql_string = "Select count(*) from BelmeMex_test_event "
        Else
            sql_string = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM BelmeMex_test_event left join ref_BelmeMex_test_type on BelmeMex_test_event.test_type_id=ref_BelmeMex_test_type.test_type_id "

        End If

        'add the parameters
        If conditional_string <> "" Then
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(conditional_string)
        End If
        ' The ORDER BY is skipped for the count for the same reason as in the export queries: a
        ' count(*) query cannot sort by plain columns.
        If return_count_only = False Then
            ' if we are not just returning a count of records then
            sql_string += " ORDER BY BelmeMex_test_event.test_type_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.gmt_event DESC"

        End If
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' The table name is q_belmemex_test_event_by_asset, not this method's name, so callers
        ' must read the results from that table.
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_test_event_by_asset")
        ' This reads the same table name given to Fill above; the two must match or the lookup
        ' returns no table.
        Return return_dataset.Tables("q_belmemex_test_event_by_asset").Rows.Count
    End Function


    ''' <summary>
    ''' Reads meas_event rows, optionally limited to a list of measurement location UUIDs, and
    ''' returns the row count of the filled table. No ORDER BY is added, so the row order is not
    ''' fixed.
    ''' </summary>
    Function q_belmemex_meas_event(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String = ""
        Dim conditional_string As String = ""
        Dim max_rows As Integer
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            If sql_parameters(I, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If

                    Case "MEAS_LOC_UUID_LIST"
                        'the listing is assumed to be a ';' delimited string listing of meas_loc_uuids
                        Dim param_array() As String
                        Dim splchar() As Char = {";"}
                        param_array = sql_parameters(I, 1).ToString.Split(splchar)
                        conditional_string += "( "
                        For J As Integer = 0 To param_array.Length - 1
                            ' Each UUID becomes its own parameter in one OR group. With no earlier
                            ' pairs, "a;b" gives "( meas_event.meas_loc_UUID = @p0 or
                            ' meas_event.meas_loc_UUID = @p1 ) ".
                            conditional_string += " meas_event.meas_loc_UUID = " + AddSqlValueParameter(sql_command, param_array(J)) + " "
                            If J < param_array.Length - 1 Then
                                conditional_string += " or "
                            End If
                        Next
                        conditional_string += ") "


                    Case Else
                        conditional_string = conditional_string & "meas_event." & QuoteSqlIdentifier(sql_parameters(I, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            ' Count mode reads meas_event with the same WHERE, so its single row holds the number
            ' of matching events.
            sql_string = "Select count(*) from meas_event  "
        Else
            sql_string = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM meas_event "

        End If

        'add the parameters
        If conditional_string <> "" Then
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(conditional_string)
        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_meas_event")
        Return return_dataset.Tables("q_belmemex_meas_event").Rows.Count
    End Function

    ''' <summary>
    ''' Reads numeric readings from mevent_num_data together with their measurement location,
    ''' location type, engineering unit and the test event at the same time, and returns the row
    ''' count of the filled table. Plain keys filter mevent_num_data columns, while two reserved
    ''' keys filter the joined location tables.
    ''' </summary>
    Function q_belmemex_mevent_num_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String = ""
        Dim conditional_string As String = ""
        Dim order_by_string As String = ""
        Dim max_rows As Integer
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            If sql_parameters(I, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If
                    Case "BELMEMEX_MLOC_TYPE_ID_LIST"
                        Dim type_id_names As New List(Of String)
                        ' The type list is split on ',' and each entry is trimmed and bound as its
                        ' own parameter. With no earlier pairs, "3, 5" gives
                        ' "ref_BelmeMex_meas_loc.belmemex_mloc_type_id in (@p0,@p1)".
                        For Each type_id As String In CStr(sql_parameters(I, 1)).Split(","c)
                            type_id_names.Add(AddSqlValueParameter(sql_command, Trim(type_id)))
                        Next
                        conditional_string = conditional_string & " ref_BelmeMex_meas_loc.belmemex_mloc_type_id in (" & String.Join(",", type_id_names) & ") and "
                    Case "ASSET_UUID"
                        ' The asset filter tests the reading's location rather than
                        ' mevent_num_data, since in this query a reading is tied to an asset only
                        ' through meas_location.
                        conditional_string = conditional_string & "meas_location.asset_uuid = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                    Case Else
                        conditional_string = conditional_string & "mevent_num_data." & QuoteSqlIdentifier(sql_parameters(I, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            ' Count mode keeps all the joins below, so the count includes any rows repeated by the
            ' last join.
            sql_string = "Select count(*) "
        Else
            sql_string = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "")
            ' Readings are sorted by their location's user tag. Readings with no location have a
            ' NULL tag, which SQL Server places first in ascending order.
            order_by_string = " order by meas_location.user_tag_ident asc"
        End If
        ' A WHERE filter on meas_location or ref_BelmeMex_meas_loc drops readings that have no
        ' matching location, despite the left joins. The last join matches every test event of the
        ' same asset at the same gmt_event, so more than one match repeats the reading.
        sql_string += " from mevent_num_data left join meas_location on meas_location.UUID = mevent_num_data.meas_loc_UUID " _
        + "left join ref_BelmeMex_meas_loc on ref_BelmeMex_meas_loc.belmemex_mloc_id=meas_location.lc_belmemex_mloc_id " _
        + "left join meas_loc_type on meas_loc_type.ml_db_site=meas_location.ml_db_site and meas_loc_type.ml_db_id=meas_location.ml_db_id and meas_loc_type.ml_type_code=meas_location.ml_type_code " _
        + "left join eng_unit_type on mevent_num_data.eu_db_site=eng_unit_type.eu_db_site and mevent_num_data.eu_db_id=eng_unit_type.eu_db_id and mevent_num_data.eu_type_code=eng_unit_type.eu_type_code " _
        + "left join ref_unit_type on ref_unit_type.ru_type_code=eng_unit_type.ru_type_code " _
        + "left join belmemex_test_event on belmemex_test_event.gmt_event=mevent_num_data.gmt_event and meas_location.asset_UUID=belmemex_test_event.asset_UUID "
        'add the parameters
        If conditional_string <> "" Then
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(conditional_string)
        End If
        sql_string += order_by_string

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_mevent_num_data")
        Return return_dataset.Tables("q_belmemex_mevent_num_data").Rows.Count
    End Function

    ''' <summary>
    ''' Reads meas_location rows, optionally limited to a ';'-separated list of location UUIDs, and
    ''' returns the row count of the filled table.
    ''' </summary>
    Function q_belmemex_meas_location(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim sql_string As String = ""
        Dim conditional_string As String = ""
        Dim max_rows As Integer
        Dim return_count_only As Boolean
        'insert parameters into the command object

        For I As Integer = 0 To UBound(sql_parameters, 1)
            If sql_parameters(I, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If

                    Case "MEAS_LOC_UUID_LIST"
                        'the listing is assumed to be a ';' delimited string listing of meas_loc_uuids
                        Dim param_array() As String

                        Dim splchar() As Char = {";"}
                        param_array = sql_parameters(I, 1).ToString.Split(splchar)
                        conditional_string += "( "
                        For J As Integer = 0 To param_array.Length - 1
                            ' Empty entries are skipped here, unlike in q_belmemex_meas_event.
                            If param_array(J) <> "" Then
                                conditional_string += " meas_location.UUID = " + AddSqlValueParameter(sql_command, param_array(J)) + " "
                                ' " or " is added after each non-empty entry that is not last in
                                ' the array. So "a;b;" leaves a trailing " or " after the @p1
                                ' test.
                                If J < param_array.Length - 1 Then
                                    conditional_string += " or "
                                End If
                            End If
                        Next
                        ' The accumulated string goes through ClsUtil.removeLastAndORInString
                        ' here, before ')' is added, at the point where a trailing " or " from a
                        ' final empty entry would otherwise sit.
                        conditional_string = ClsUtil.removeLastAndORInString(conditional_string)
                        ' Unlike in q_belmemex_meas_event, this group ends in " and ", so later
                        ' clauses can follow it. The final trailing " and " is then handled along
                        ' with the rest at the WHERE.
                        conditional_string += ") and "

                    Case Else
                        conditional_string = conditional_string & "meas_location." & QuoteSqlIdentifier(sql_parameters(I, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next I
        '   if we are to return a count of matching records or the number of matching records, then use the select count
        If return_count_only = True Then
            sql_string = "Select count(*) from meas_location  "
        Else
            ' No ORDER BY is added, so the row order is not fixed.
            sql_string = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM meas_location "

        End If

        'add the parameters
        If conditional_string <> "" Then
            sql_string = sql_string + " where " + ClsUtil.removeLastAndORInString(conditional_string)
        End If


        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, max_rows, "q_belmemex_meas_location")
        Return return_dataset.Tables("q_belmemex_meas_location").Rows.Count
    End Function

End Class
End Namespace
