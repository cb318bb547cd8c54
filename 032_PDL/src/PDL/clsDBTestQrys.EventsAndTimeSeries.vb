' Seven query builders, each turning a two-column array of name/value pairs into a SELECT, running
' it through a SqlDataAdapter on the caller's connection and loading the rows into a named table
' of the caller's DataSet. Every method scans sql_parameters first, pulling out control flags such
' as COUNT_ONLY and turning most other entries into bound values @p0, @p1 and so on, each with a
' matching clause ending in " and ". It then assembles the statement, passing the clause list
' through ClsUtil.removeLastAndORInString before placing it after where. The selected columns come
' from _clsDBGlobs.BuildSelectColumns applied to return_columns, and each call returns the row
' count of the table it filled.
Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' Reads ref_BelmeMex_event_type with an equality filter on every column named in
    ''' sql_parameters, returning the chosen columns, a single count row, or only the empty column
    ''' layout.
    ''' </summary>
    Public Function q_belmemex_ref_belmemex_event_type(ByVal sql_connection As SqlClient.SqlConnection, _
                                        ByVal sql_parameters As Object(,), _
                                        ByVal return_columns As Object(,), _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String
        Dim sql_select As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        ' startRowIndex is never assigned, so it stays 0; it is passed to Fill as maxRecords,
        ' where 0 means no row limit.
        Dim startRowIndex As Integer

        structure_only = False
        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                ' Only the copy used for matching is trimmed and upper-cased; the Case Else branch
                ' writes the original name into the SQL, so keys match in any case but column
                ' names are used as typed.
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    ' Only a value equal to 1 sets the flag; any other non-empty value leaves it
                    ' off.
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                Case "STRUCTURE_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        structure_only = True
                    End If
                Case Else
                    ' Parameter names follow the collection size, so the first bound value is @p0,
                    ' the next @p1, and each name stays unique within this command.
                    param_name = "@p" & cmd.Parameters.Count
                    ' The value is bound as a string whatever its original type, leaving any
                    ' conversion to the server.
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    ' For the pair ("event_type_id", "4") as the first filter this appends
                    ' "ref_BelmeMex_event_type.event_type_id =@p0 and ".
                    sql_select = sql_select & "ref_BelmeMex_event_type." & sql_parameters(param_idx, 0) & " =" & param_name & " and "
                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If structure_only Then
            ' 1=2 is never true, so the fill gives the table its columns from the result schema
            ' but no rows, and the method returns 0.
            sql_command = "SELECT  * from ref_BelmeMex_event_type where 1=2"
        Else

            If count_only Then
                ' A count query yields one row holding the total, so the method returns 1 and the
                ' count itself sits in the first cell of that row.
                sql_command = "Select count(*) "
            Else
                sql_command = "SELECT  " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
            End If

            sql_command = sql_command & " FROM ref_BelmeMex_event_type  "


            ' With no filters the statement has no where clause and returns every row.
            If sql_select <> "" Then
                sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_select)
            End If
        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        ' A DataSet must be passed in: Fill writes into it under this table name and the row count
        ' is read back from the same table. If that table already exists from an earlier call,
        ' Fill adds to its rows, so the returned count includes them.
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_ref_belmemex_event_type")
        Return (return_dataset.Tables("q_belmemex_ref_belmemex_event_type").Rows.Count)
    End Function
    ''' <summary>
    ''' Lists measurement events per measurement location, with ASSET_UUID filtering on the
    ''' location's asset and every other key on a meas_event column.
    ''' </summary>
    Public Function q_belmemex_meas_event_by_event_date(ByVal sql_connection As SqlClient.SqlConnection, _
                                        ByVal sql_parameters As Object(,), _
                                        ByVal return_columns As Object(,), _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String
        Dim sql_select As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean = False
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer

        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                ' ASSET_UUID is the one key aimed at meas_location rather than meas_event, which
                ' is why it has its own branch.
                Case "ASSET_UUID"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "meas_location.asset_uuid = " & param_name & " and "
                Case Else
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "meas_event." & sql_parameters(param_idx, 0) & " = " & param_name & " and "
                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If count_only Then
            ' The count branch reads meas_event on its own, without the location join.
            sql_command = "Select count(*) from meas_event "
        Else
            ' Starting from meas_location with a left join keeps locations that have no events,
            ' each giving one row with empty event columns.
            sql_command = "SELECT " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " from meas_location " & _
                         " left join meas_event on meas_event.meas_loc_UUID=meas_location.UUID "
        End If

        If sql_select <> "" Then
            sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_select)
        End If
        If Not count_only Then
            ' Newest events come first; the count query gets no ordering since it returns a single
            ' row.
            sql_command = sql_command & " order by meas_event.gmt_event desc"
        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        ' The result table is named q_belmemex_meas_event rather than after the method, and
        ' callers find the rows under that name.
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_meas_event")
        Return (return_dataset.Tables("q_belmemex_meas_event").Rows.Count)
    End Function

    ''' <summary>
    ''' Joins every measurement event, tagged with its location's asset, to the matching test event
    ''' where one exists.
    ''' </summary>
    Public Function q_belmemex_test_meas_event_summary(ByVal sql_connection As SqlClient.SqlConnection, _
                                        ByVal sql_parameters As Object(,), _
                                        ByVal return_columns As Object(,), _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String
        Dim sql_select As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer

        structure_only = False
        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                Case "STRUCTURE_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        structure_only = True
                    End If
                Case Else
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    ' Filters apply to the derived table c, so keys must name meas_event columns
                    ' or asset_UUID; gmt_event as the first filter becomes "c.gmt_event =@p0 and
                    ' ".
                    sql_select = sql_select & "c." & sql_parameters(param_idx, 0) & " =" & param_name & " and "
                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If structure_only Then
            ' The structure-only result carries the column layout of ref_BelmeMex_event_type with
            ' no rows.
            sql_command = "SELECT  * from ref_BelmeMex_event_type where 1=2"
        Else
            If count_only Then
                sql_command = "Select count(*) "
            Else
                sql_command = "SELECT  " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
            End If

            ' c is meas_location joined to meas_event, so each event gains the asset_UUID of its
            ' location. The right join keeps every row of c and fills the belmemex_test_event
            ' columns only when a test event shares the asset, event time and test type; otherwise
            ' those columns are empty.
            sql_command = sql_command & " from belmemex_test_event " & _
                          " right join ( select meas_location.asset_UUID,meas_event.* from meas_location " & _
                          "join meas_event on meas_event.meas_loc_UUID=meas_location.UUID) c " & _
                          " on c.asset_uuid=belmemex_test_event.asset_uuid and c.gmt_event=BelmeMex_test_event.gmt_event  and c.test_type_id=BelmeMex_test_event.test_type_id "

            If sql_select <> "" Then
                sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_select)
            End If
        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_test_meas_event_summary")
        Return (return_dataset.Tables("q_belmemex_test_meas_event_summary").Rows.Count)
    End Function


    ''' <summary>
    ''' Ranks test events within each test type and asset section, newest first, so callers can keep
    ''' the latest N per group, optionally ranking baseline and ordinary tests separately and
    ''' combining both.
    ''' </summary>
    Public Function q_belmemex_test_event_by_asset_for_pdp_export(ByVal sql_connection As SqlClient.SqlConnection, _
                                        ByVal sql_parameters As Object(,), _
                                        ByVal return_columns As Object(,), _
                                        ByVal database_type As BELMEMEX_DatabaseType, _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String
        Dim baseline_sql_command As String = ""
        Dim sql_select As String = ""
        Dim top_sql_select As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer
        Dim param_index As Integer
        Dim include_baselines As Boolean = False

        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                ' A comma-separated list becomes an IN clause with one parameter per item: "3,7"
                ' gives "BelmeMex_test_event.test_type_id in (@p0,@p1) and ". Items are bound
                ' exactly as split, so spaces after commas stay in the values.
                Case "TEST_TYPE_ID_LIST"

                    Dim test_type_id_list() As String = sql_parameters(param_idx, 1).ToString().Split(",")
                    ' Split always returns at least one element and an empty value never reaches
                    ' this point, so this branch always runs.
                    If test_type_id_list.Length > 0 Then

                        sql_select = sql_select & "BelmeMex_test_event.test_type_id in ("

                        For param_index = 0 To test_type_id_list.Length - 1
                            param_name = "@p" & cmd.Parameters.Count
                            cmd.Parameters.AddWithValue(param_name, test_type_id_list(param_index))
                            sql_select = sql_select & param_name
                            If param_index < (test_type_id_list.Length - 1) Then
                                sql_select = sql_select & ","
                            End If
                        Next
                        sql_select = sql_select & ") and  "
                    End If

                Case "MEASUREMENT_SOURCE_CONDITION"
                    ' The value is written straight after the column name rather than bound, so it
                    ' must carry its own operator and operand; "= 2" yields
                    ' "BelmeMex_test_event.measurement_source_condition = 2 and ".
                    sql_select = sql_select & "BelmeMex_test_event.measurement_source_condition " & sql_parameters(param_idx, 1) & " and "

                Case "MIN_GMT_EVENT"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "BelmeMex_test_event.gmt_event >= " & param_name & " and "

                Case "MAX_GMT_EVENT"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "BelmeMex_test_event.gmt_event <=" & param_name & " and "
                Case "BASELINE_TEST_ONLY"
                    ' Any non-empty value adds this filter; the value itself is not read.
                    sql_select = sql_select & "BelmeMex_test_event.baseline= '1' and "

                Case "INCLUDE_BASELINE_TEST"
                    If sql_parameters(param_idx, 1) = 1 Then
                        include_baselines = True
                    End If

                ' TOP_TESTS filters on the row_num rank outside the ranking subquery and is joined
                ' with or, so a value of N keeps the N newest tests of each type and section.
                Case "TOP_TESTS"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    top_sql_select = top_sql_select & "BelmeMex_test_event.row_num <= " & param_name & " or "

                Case Else
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "BelmeMex_test_event." & sql_parameters(param_idx, 0) & " = " & param_name & " and "
                End Select
            End If
        Next param_idx

        ' The inner select numbers rows per test_type_id and belmemex_as_sect_id by descending
        ' gmt_event, so row_num 1 is the latest test in each group. The outer select reuses the
        ' same column list against the derived table, which carries the base table's name so names
        ' qualified with it still resolve.
        sql_command = "select " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " from (" & _
        "SELECT row_number() over (partition by belmemex_test_event.test_type_id,BelmeMex_test_event.belmemex_as_sect_id order by belmemex_test_event.gmt_event desc) row_num , " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & _
        " FROM BelmeMex_test_event "


        If sql_select <> "" Then
            sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_select)
        End If
        ' The baseline half copies the statement before it is closed: it repeats the filters, adds
        ' baseline=1 and closes its own derived table, while the main half adds baseline=0. Both
        ' extend the existing where clause with and, so at least one other filter must be present
        ' for the text to be valid.
        If include_baselines Then

            baseline_sql_command = " union " & sql_command & "  and baseline=1) belmemex_test_event  "
            ' Ranking then runs separately within each half, so baseline tests never take places
            ' in the ordinary tests' top N.
            sql_command = sql_command & "  and baseline=0 "
        End If

        sql_command = sql_command & ") belmemex_test_event "

        'Construct the select statement for the coloumns desired
        If top_sql_select <> "" Then
            sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(top_sql_select)
            If include_baselines Then
                ' The same rank limit goes on the baseline half, so with TOP_TESTS of 2 each group
                ' returns up to two ordinary and two baseline tests.
                baseline_sql_command = baseline_sql_command & " where " & ClsUtil.removeLastAndORInString(top_sql_select)
            End If
        End If

        ' The union drops rows that come out identical in both halves.
        sql_command = sql_command & baseline_sql_command

        ' The ordering applies to the whole result, union included, and names test_type_id,
        ' belmemex_as_sect_id and gmt_event, which the outer query only exposes when the column
        ' list includes them.
        sql_command = sql_command & " order by test_type_id,belmemex_as_sect_id, gmt_event desc "

        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        ' Rows land in the table q_belmemex_test_event_by_asset, which is also where the count is
        ' read.
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_test_event_by_asset")
        Return (return_dataset.Tables("q_belmemex_test_event_by_asset").Rows.Count)
    End Function

    ''' <summary>
    ''' Lists SPA peak rows by walking asset to meas_location to BelmeMex_spa_peak with inner joins,
    ''' so only assets with locations that have peaks appear.
    ''' </summary>
    Public Function q_belmemex_spa_peak_by_event_date(ByVal sql_connection As SqlClient.SqlConnection, _
                                        ByVal sql_parameters As Object(,), _
                                        ByVal return_columns As Object(,), _
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String
        Dim sql_select As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer

        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                Case "ASSET_UUID"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    ' ASSET_UUID matches asset.uuid; every other key is taken as a
                    ' BelmeMex_spa_peak column.
                    sql_select = sql_select & "asset.uuid = " & param_name & " and "

                Case Else
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "BelmeMex_spa_peak." & sql_parameters(param_idx, 0) & " = " & param_name & " and "
                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If count_only Then
            ' The count reads BelmeMex_spa_peak alone, without the asset and location joins.
            sql_command = "Select count(*) from BelmeMex_spa_peak "
        Else
            ' A peak must match its location on both meas_loc_site and the location UUID.
            sql_command = "SELECT " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " from asset " & _
                               " INNER JOIN meas_location ON asset.UUID = meas_location.asset_UUID  " & _
                               " INNER Join BelmeMex_spa_peak ON meas_location.meas_loc_site = BelmeMex_spa_peak.meas_loc_site AND " & _
                               "meas_location.UUID = BelmeMex_spa_peak.meas_loc_UUID  "
        End If

        If sql_select <> "" Then
            sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_select)
        End If
        If Not count_only Then
            ' Newest peaks come first; the count query is left unordered.
            sql_command = sql_command & " order by BelmeMex_spa_peak.gmt_event desc"
        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_spa_peak")
        Return (return_dataset.Tables("q_belmemex_spa_peak").Rows.Count)
    End Function
    ''' <summary>
    ''' Collects distinct rows for measurement locations joined to their reference data, events,
    ''' test events, numeric event data and segment locations, filtered by location type, test type,
    ''' event time and asset.
    ''' </summary>
    Public Function q_belmemex_test_for_time_series_data(ByVal sql_connection As SqlClient.SqlConnection, _
                                 ByVal sql_parameters As Object(,), _
                                 ByVal return_columns As Object(,), _
                                 ByVal database_type As BELMEMEX_DatabaseType, _
                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String = ""
        Dim sql_select As String = ""
        Dim sql_select_end As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer


        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                ' Only these four keys and COUNT_ONLY are read; there is no Case Else, so any
                ' other name in sql_parameters has no effect.
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                Case "BELMEMEX_MLOC_TYPE_ID_LIST"
                    ' Each comma-separated item is trimmed and bound separately: "2, 5" gives
                    ' "ref_BelmeMex_meas_loc.belmemex_mloc_type_id in ( @p0,@p1) and " with the
                    ' values "2" and "5".
                    Dim mloc_type_id_list() As String = sql_parameters(param_idx, 1).ToString().Split(",")
                    Dim mloc_index As Integer
                    sql_select = sql_select & " ref_BelmeMex_meas_loc.belmemex_mloc_type_id in ( "
                    For mloc_index = 0 To mloc_type_id_list.Length - 1
                        param_name = "@p" & cmd.Parameters.Count
                        cmd.Parameters.AddWithValue(param_name, mloc_type_id_list(mloc_index).Trim())
                        sql_select = sql_select & param_name
                        If mloc_index < (mloc_type_id_list.Length - 1) Then
                            sql_select = sql_select & ","
                        End If
                    Next
                    sql_select = sql_select & ") and "

                Case "TEST_TYPE_ID"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, sql_parameters(param_idx, 1).ToString())
                    sql_select = sql_select & " BelmeMex_test_event.test_type_id = " & param_name & " and "
                Case "GMT_EVENT"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "mevent_num_data.gmt_event = " & param_name & " and "
                Case "ASSET_UUID"
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    sql_select = sql_select & "meas_location.asset_uuid = " & param_name & " and "
                    ' The asset's UUID also drives a subquery listing the section ids for its
                    ' asset type, and test events are kept only for those sections. It reuses the
                    ' same parameter name, so one bound value serves both places; if ASSET_UUID
                    ' appears twice, the last one sets this condition.
                    sql_select_end = " and BelmeMex_test_event.belmemex_as_sect_id in (select belmemex_as_sect_id from asset left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code left join ref_BelmeMex_as_sect_type on ref_BelmeMex_asset_type.belmemex_as_type_id=ref_BelmeMex_as_sect_type.belmemex_as_type_id where asset.uuid= " & param_name & ") "

                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If count_only Then
            ' The count reads meas_location alone, without the joins.
            sql_command = "Select count(*) from meas_location "
        Else
            ' distinct removes the duplicate rows this chain of left joins produces when a
            ' location has several events, numeric data rows or segment matches.
            sql_command = "SELECT distinct " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "") & " from meas_location " & _
                            "left join ref_BelmeMex_meas_loc on meas_location.ml_db_site=ref_BelmeMex_meas_loc.ml_db_site " & _
                            "and meas_location.ml_db_id=ref_BelmeMex_meas_loc.ml_db_id " & _
                            "and meas_location.ml_type_code=ref_BelmeMex_meas_loc.ml_type_code " & _
                            "   and meas_location.lc_belmemex_as_sect_id=ref_BelmeMex_meas_loc.belmemex_as_sect_id and meas_location.lc_belmemex_mloc_id= ref_BelmeMex_meas_loc.belmemex_mloc_id " & _
                            "left join meas_event on meas_location.UUID=meas_event.meas_loc_UUID " & _
                            "left join BelmeMex_test_event on BelmeMex_test_event.gmt_event=meas_event.gmt_event " & _
                            "left join mevent_num_data on meas_location.UUID=mevent_num_data.meas_loc_UUID " & _
                            "left join asset_on_segment on meas_location.asset_UUID=asset_on_segment.asset_UUID " & _
                            "left join segment_meas_location on segment_meas_location.segment_uuid=asset_on_segment.segment_uuid " & _
                            "and     meas_location.ml_db_site=segment_meas_location.ml_db_site " & _
                            "and meas_location.ml_db_id=segment_meas_location.ml_db_id " & _
                            "and meas_location.ml_type_code=segment_meas_location.ml_type_code " & _
                            "and     meas_location.lc_belmemex_as_sect_id=segment_meas_location.lc_belmemex_as_sect_id " & _
                            "and meas_location.lc_belmemex_mloc_id= segment_meas_location.lc_belmemex_mloc_id  "
        End If

        ' sql_select_end starts with " and " and is appended after the helper has processed
        ' sql_select; it is only set together with the asset filter, so it never appears without a
        ' where clause.
        If sql_select <> "" Then
            sql_select = ClsUtil.removeLastAndORInString(sql_select)
            If sql_select_end <> "" Then
                sql_select = sql_select & sql_select_end
            End If
            sql_command = sql_command & " where " & sql_select

        End If
        If Not count_only Then
            ' Rows come back grouped by location type id in ascending order.
            sql_command = sql_command & " ORDER BY ref_BelmeMex_meas_loc.belmemex_mloc_type_id ASC"

        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_time_series_data")
        Return (return_dataset.Tables("q_belmemex_time_series_data").Rows.Count)

    End Function

    ''' <summary>
    ''' Reads time_series_prior_severity_rank with an equality filter on every column named in
    ''' sql_parameters, returning either the chosen columns or a one-row count.
    ''' </summary>
    Public Function q_belmemex_time_series_prior_severity_rank(ByVal sql_connection As SqlClient.SqlConnection, _
                                   ByVal sql_parameters As Object(,), _
                                   ByVal return_columns As Object(,), _
                                   ByVal database_type As BELMEMEX_DatabaseType, _
                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_command As String = ""
        Dim sql_where As String = ""
        Dim param_idx As Integer
        Dim count_only As Boolean
        Dim param_id As String
        Dim param_name As String
        Dim cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim startRowIndex As Integer

        ''Evaluate parameters in sql_parameters
        For param_idx = 0 To UBound(sql_parameters, 1)
            If sql_parameters(param_idx, 1) <> "" Then
                param_id = UCase(RTrim(sql_parameters(param_idx, 0)))
                Select Case param_id
                Case "COUNT_ONLY"
                    If sql_parameters(param_idx, 1) = 1 Then
                        count_only = True
                    End If
                Case Else
                    param_name = "@p" & cmd.Parameters.Count
                    cmd.Parameters.AddWithValue(param_name, CStr(sql_parameters(param_idx, 1)))
                    ' A key written as "col" becomes "time_series_prior_severity_rank.col = @p0
                    ' and " when it is the first filter.
                    sql_where = sql_where & "time_series_prior_severity_rank." & sql_parameters(param_idx, 0) & " = " & param_name & " and "
                End Select
            End If
        Next param_idx

        'Construct the select statement for the coloumns desired
        If Not count_only Then
            sql_command = "SELECT " & Me._clsDBGlobs.BuildSelectColumns(return_columns, "")
        Else
            sql_command = "Select count(*) "
        End If

        sql_command = sql_command & " from time_series_prior_severity_rank "

        ' No ordering is added, so rows arrive in whatever order the server returns them.
        If sql_where <> "" Then
            sql_command = sql_command & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If
        cmd.CommandText = sql_command
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        ' The result goes into the table q_belmemex_time_series_prior_severity_rank, from which
        ' the count is read.
        da.Fill(return_dataset, 0, startRowIndex, "q_belmemex_time_series_prior_severity_rank")
        Return (return_dataset.Tables("q_belmemex_time_series_prior_severity_rank").Rows.Count)

    End Function


End Class
End Namespace
