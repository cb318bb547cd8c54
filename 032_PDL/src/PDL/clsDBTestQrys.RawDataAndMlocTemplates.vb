Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

#Region "BelmeMex Tables"

    '***************************************************
    'CBM data ************************************************************************************************
    '****************************************************
    Public Function q_belmemex_ts_data_by_user_global(ByVal sql_connection As SqlClient.SqlConnection, _
        ByVal sql_parameters(,) As Object, _
        ByVal return_columns(,) As Object, _
        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql As String
        Dim sql_where As String = ""
        Dim i As Integer
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim rows_affected As Integer
        Dim testerDefault As Integer


        'Add the WHERE clauses
        For i = 0 To UBound(sql_parameters)

            'Make sure that there is a value sent for the parameter
            If sql_parameters(i, 1) <> "" Then
                ' Keys are matched ignoring case and trailing blanks. Only the value goes in as a
                ' parameter; the key text itself is put into the SQL, so it must be a real column
                ' of the table it is qualified with. Rows whose value is Nothing or empty are
                ' skipped.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "USER_G_TS_ID"
                        ' Parameter names come from the row index, so they stay unique even when
                        ' earlier rows were skipped.
                        sql_where = sql_where & "ts_user_global_num_data." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                    Case Else
                        'All other variables
                        sql_where = sql_where & "ref_BelmeMex_ts_setup." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i

        ' DISTINCT returns rows that the joins produce more than once as a single row.
        sql = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from eng_unit_type " & _
        "INNER JOIN ref_BelmeMex_ts_setup ON eng_unit_type.eu_db_site = ref_BelmeMex_ts_setup.eu_db_site AND      " & _
        "eng_unit_type.eu_db_id = ref_BelmeMex_ts_setup.eu_db_id AND eng_unit_type.eu_type_code = ref_BelmeMex_ts_setup.eu_type_code " & _
        "INNER JOIN ts_user_global_num_data ON ref_BelmeMex_ts_setup.ts_id= ts_user_global_num_data.ts_id " & _
                  "INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id "


        ' Both the filter and the ORDER BY are added only when at least one filter value was
        ' given. With no filters, every joined row comes back in no set order.
        If sql_where <> "" Then
            sql = sql & " where " & ClsUtil.removeLastAndORInString(sql_where) & " order by ref_BelmeMex_ts_setup.ordering_seq"
        End If


        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        ' testerDefault is never assigned, so it stays 0. Fill treats a maximum of 0 records as
        ' all rows from the first one on. return_dataset must not be Nothing, or Fill throws. Fill
        ' opens a closed connection and closes it again, and leaves an open one open.
        da.SelectCommand = sql_command

        'Finally fill up the memtable that was passed in
        da.Fill(return_dataset, 0, testerDefault, "q_belmemex_ts_data_by_user_global")

        'Return the number of rows that the query returned
        rows_affected = return_dataset.Tables("q_belmemex_ts_data_by_user_global").Rows.Count
        ' If the dataset already held this table, Fill adds to it, so the count includes the rows
        ' that were already there.
        Return rows_affected
    End Function

#End Region

    '**************************************************************************************
    'Downloaded.Data
    '***************************************************

    Function query_raw_data(ByVal sql_connection As SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql As String
        Dim sql_where As String = ""
        Dim i As Integer, count_only_flag As Boolean
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim rows_affected As Integer
        Dim testerDefault As Boolean

        'Loop through the parameters
        'add all of the where clasues
        For i = 0 To UBound(sql_parameters)

            'Make sure that there is a value sent for the parameter
            If sql_parameters(i, 1) <> "" Then

                ' Keys are matched ignoring case and trailing blanks. Any key not listed below
                ' becomes an equality test on the BelmeMex_sp_raw_data column of that name.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        ' The value is compared as a number, so 1 and "1" both set the flag. Text
                        ' that is not numeric throws an InvalidCastException here.
                        If sql_parameters(i, 1) = 1 Then
                            count_only_flag = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' Both bounds are inclusive. Giving both MIN_GMT_EVENT and MAX_GMT_EVENT
                        ' selects a closed range, so events stamped exactly at either end are
                        ' kept.
                        sql_where = sql_where & "BelmeMex_sp_raw_data.gmt_event >= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "MAX_GMT_EVENT"
                        sql_where = sql_where & "BelmeMex_sp_raw_data.gmt_event <= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                    Case Else
                        'All other variables
                        sql_where = sql_where & "BelmeMex_sp_raw_data." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select

            End If
        Next i

        'Add the where clases selected above
        'Check for just count here so the rest of the query does not get processed 
        If count_only_flag = True Then
            ' The count query yields a single row, so the return value is 1 and the count itself
            ' is in that row's first column.
            sql = "Select count(*) from BelmeMex_sp_raw_data "
        Else

            'SQL is different due to the search field
            sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_sp_raw_data " &
            "LEFT OUTER JOIN eng_unit_type ON BelmeMex_sp_raw_data.eu_db_site = eng_unit_type.eu_db_site AND " &
            "BelmeMex_sp_raw_data.eu_db_id = eng_unit_type.eu_db_id AND BelmeMex_sp_raw_data.eu_type_code = eng_unit_type.eu_type_code  " &
            "LEFT OUTER JOIN eng_unit_type eng_unit_type_1 ON BelmeMex_sp_raw_data.x_eu_db_site = eng_unit_type_1.eu_db_site AND       " & _
            "BelmeMex_sp_raw_data.x_eu_type_code = eng_unit_type_1.eu_type_code  " &
            "LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site AND " &
            "      eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id And eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code "
        End If

        If sql_where <> "" Then
            ' The loop leaves a trailing " and ", and the rstat_type_code test completes it, so
            ' the clause is not trimmed here. The rstat_type_code = 1 test is present only when
            ' some other filter was given.
            sql = sql & " where " & sql_where & " BelmeMex_sp_raw_data.rstat_type_code = 1"
        End If
        If Not count_only_flag Then

            ' Rows are ordered only for the full select, since the count query returns one row.
            sql = sql & " order by gmt_event, BelmeMex_sp_raw_data.ordering_seq"

        End If


        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        da.SelectCommand = sql_command

        ' The table is named query_vector_data rather than after this function, and callers must
        ' read it under that name.
        da.Fill(return_dataset, "query_vector_data")
        'Return the number of rows that the query returned
        rows_affected = return_dataset.Tables("query_vector_data").Rows.Count
        Return rows_affected

    End Function

    '========
    '  1
    '========

    Public Function q_belmemex_test_raw_mloc_tmp(ByVal sql_connection As SqlClient.SqlConnection, _
   ByVal sql_parameters(,) As Object, _
   ByVal return_columns(,) As Object, _
   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '2018-07-26 release 3.60

        Dim sql As String
        Dim sql_where As String = ""
        Dim i As Integer
        Dim count_only_Flag As Boolean
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim rows_affected As Integer
        Dim testerDefault As Integer

        'Build the WHEREs
        For i = 0 To UBound(sql_parameters)

            ' if the parm is empty = null, then skip romit it from the where
            If sql_parameters(i, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    '************************
                    ' if CountOnly Flag True don't build the where
                    ' because you have to run the entire query to get alll of the rows
                    ' and then bind the data set - which will have all of the rows
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then

                            count_only_Flag = True

                        End If

                    ' The asset keys filter on meas_location. Every other key filters on
                    ' ref_BelmeMex_test_mloc.
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sql_where = sql_where & "meas_location." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                    Case Else
                        'All other variables
                        sql_where = sql_where & "ref_BelmeMex_test_mloc." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                End Select

            End If

        Next i

        '*********
        'Bind the where clauses to the SQL
        '*********
        'Add the where clases selected above
        '*************************8
        'Select Command
        sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
            " FROM meas_location INNER JOIN " &
            "ref_BelmeMex_test_mloc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id " &
            "INNER JOIN " &
            "meas_loc_type ON meas_location.ml_db_site = meas_loc_type.ml_db_site AND " &
            "meas_location.ml_db_id = meas_loc_type.ml_db_id And meas_location.ml_type_code = meas_loc_type.ml_type_code  " &
            "INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_test_mloc.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id "

        'append the wheres to the sql
        If sql_where <> "" Then

            ' The mim_tech_id = 1 test and the ordering are added only when at least one filter
            ' was given. Without filters, rows of every mim_tech_id come back in no set order.
            sql = sql & " where ref_BelmeMex_test_mloc.mim_tech_id = 1 and " &
                ClsUtil.removeLastAndORInString(sql_where) &
                " ORDER BY ref_BelmeMex_test_mloc.ordering_seq"

        End If


        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        da.SelectCommand = sql_command

        'Finally fill up the memtable that was passed in
        da.Fill(return_dataset, 0, testerDefault, "q_belmemex_test_raw_mloc_tmp")

        'Return the number of rows that the query returned
        rows_affected = return_dataset.Tables("q_belmemex_test_raw_mloc_tmp").Rows.Count
        Return rows_affected

    End Function

    '========
    '  2  Scalar Temp Table
    '========

    Public Function q_belmemex_test_scalar_mloc_tmp(ByVal sql_connection As SqlClient.SqlConnection, _
   ByVal sql_parameters(,) As Object, _
   ByVal return_columns(,) As Object, _
   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '2018-07-26 release 3.60

        Dim sql As String
        Dim sql_where As String = ""
        Dim i As Integer
        Dim count_only_Flag As Boolean
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim rows_affected As Integer
        Dim testerDefault As Integer
        Dim showAllFlag As Boolean

        'Build the WHEREs
        For i = 0 To UBound(sql_parameters)

            ' if the parm is empty = null, then skip romit it from the where
            If sql_parameters(i, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    '************************
                    ' if CountOnly Flag True don't build the where
                    ' because you have to run the entire query to get alll of the rows
                    ' and then bind the data set - which will have all of the rows
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then

                            count_only_Flag = True

                        End If

                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sql_where = sql_where & "meas_location." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                    ' A SHOW_ALL row with an empty value is skipped, so the flag stays False just
                    ' as when it is absent.
                    Case "SHOW_ALL"
                        If sql_parameters(i, 1) = 1 Then
                            showAllFlag = True
                        Else
                            showAllFlag = False
                        End If

                    Case Else
                        'All other variables
                        sql_where = sql_where & "ref_BelmeMex_test_mloc." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                End Select

            End If

        Next i

        '*********
        'Bind the where clauses to the SQL
        '*********
        'Add the where clases selected above
        '*************************8
        'Select Command


        sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
        " FROM ref_BelmeMex_meas_loc_type INNER JOIN " & _
        "ref_BelmeMex_meas_loc ON ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id = ref_BelmeMex_meas_loc.belmemex_mloc_type_id " & _
        "INNER JOIN " & _
        "meas_location      INNER JOIN " & _
        "ref_BelmeMex_test_mloc ON " & _
        "meas_location.lc_belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id " & _
        "INNER JOIN " & _
        "meas_loc_type ON " & _
        "meas_location.ml_db_site = meas_loc_type.ml_db_site AND " & _
        "         meas_location.ml_db_id = meas_loc_type.ml_db_id AND " & _
        "meas_location.ml_type_code = meas_loc_type.ml_type_code ON " & _
        "ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id "

        'append the wheres to the sql
        If sql_where <> "" Then
            ' The trailing " and " is removed first so that the ordering_seq test can be joined
            ' with its own " and ".
            sql_where = ClsUtil.removeLastAndORInString(sql_where)
            ' Unless SHOW_ALL is 1, rows with ordering_seq of 0 or less are left out. This and the
            ' mim_tech_id = 8 test apply only when at least one filter was given.
            If Not showAllFlag Then
                sql_where = sql_where & " and (ref_belmemex_test_mloc.ordering_seq > 0) "
            End If
            ' In the FROM above, the last ON belongs to the first "INNER JOIN meas_location".
            ' meas_location and its two inner joins therefore form one group, which is joined to
            ' ref_BelmeMex_meas_loc on belmemex_mloc_id.
            sql = sql & " where " &
                "ref_BelmeMex_test_mloc.mim_tech_id = 8 and " &
                sql_where &
                " ORDER BY ref_BelmeMex_test_mloc.ordering_seq"
        End If

        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        da.SelectCommand = sql_command

        'Finally fill up the memtable that was passed in
        da.Fill(return_dataset, 0, testerDefault, "q_belmemex_test_scalar_mloc_tmp")

        'Return the number of rows that the query returned
        rows_affected = return_dataset.Tables("q_belmemex_test_scalar_mloc_tmp").Rows.Count
        Return rows_affected

    End Function

    '########
    '
    '########

    '***************************************************

    Function q_belmemex_test_event_num_mloc_tmp(ByVal sql_connection As SqlClient.SqlConnection, _
                                            ByVal sql_parameters(,) As Object, _
                                            ByVal return_columns(,) As Object, _
                                            Optional ByVal return_dataset As DataSet = Nothing) As Integer


        '2018-07-26 release 3.60
        Dim sql As String
        Dim sql_where As String = ""
        Dim i As Integer
        Dim count_only_Flag As Boolean
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim rows_affected As Integer
        Dim testerDefault As Boolean
        Dim showAllFlag As Boolean

        'Build the WHEREs
        For i = 0 To UBound(sql_parameters)

            ' if the parm is empty = null, then skip romit it from the where
            If sql_parameters(i, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    '************************
                    ' if CountOnly Flag True don't build the where
                    ' because you have to run the entire query to get alll of the rows
                    ' and then bind the data set - which will have all of the rows
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then

                            count_only_Flag = True

                        End If

                    Case "MIN_GMT_EVENT"
                        sql_where = sql_where & "BelmeMex_test_event_num_data.gmt_event >= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "MAX_GMT_EVENT"
                        sql_where = sql_where & "BelmeMex_test_event_num_data.gmt_event <= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    ' A SHOW_ALL row with an empty value is skipped, so the flag stays False and
                    ' the ordering_seq filter below applies.
                    Case "SHOW_ALL"
                        If sql_parameters(i, 1) = 1 Then
                            showAllFlag = True
                        Else
                            showAllFlag = False
                        End If


                    Case Else
                        'All other variables
                        sql_where = sql_where & "BelmeMex_test_event_num_data." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                End Select

            End If

        Next i

        '*********
        'Bind the where clauses to the SQL
        '*********
        'Add the where clases selected above
        '*************************8
        'Select Command
        ' The count has the joins and filters of the full select, so it counts the rows it lists.
        If count_only_Flag Then
            sql = "Select count(*)"
        Else
            sql = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql = sql & _
        " FROM BelmeMex_test_event_num_data " & _
            "INNER JOIN eng_unit_type ON BelmeMex_test_event_num_data.eu_db_site = eng_unit_type.eu_db_site AND  " & _
            "    BelmeMex_test_event_num_data.eu_db_id = eng_unit_type.eu_db_id AND BelmeMex_test_event_num_data.eu_type_code = eng_unit_type.eu_type_code " & _
            "INNER JOIN ref_belmemex_meas_loc ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id " & _
            "INNER JOIN ref_belmemex_test_event_num_prop ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_belmemex_test_event_num_prop.belmemex_mloc_id " & _
            "AND      BelmeMex_test_event_num_data.test_type_id = ref_belmemex_test_event_num_prop.test_type_id " & _
            "AND BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_belmemex_test_event_num_prop.belmemex_as_sect_id "

        'append the wheres to the sql
        If sql_where <> "" Then
            sql = sql & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If
        ' Unlike the other queries, this filter is added even when no filter values were given. A
        ' row is then kept only when its ref_belmemex_test_event_num_prop.ordering_seq is greater than
        ' 0.
        If Not showAllFlag Then
            ' The connector depends on whether a WHERE was already added above, so that exactly
            ' one WHERE appears.
            If sql.ToLower.Contains(" where ") Then
                sql = sql & " and "
            Else
                sql = sql & " where "
            End If
            sql = sql & " ref_BelmeMex_test_event_num_prop.ordering_seq > 0 "
        End If
        ' The newest events come first. Rows with the same gmt_event follow the property's
        ' ordering_seq.
        If Not count_only_Flag Then
            sql = sql & " ORDER BY BelmeMex_test_event_num_data.gmt_event DESC, ref_belmemex_test_event_num_prop.ordering_seq"
        End If

        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        da.SelectCommand = sql_command

        'Finally fill up the memtable that was passed in
        da.Fill(return_dataset, "q_belmemex_test_event_num_mloc_tmp")

        'Return the number of rows that the query returned
        rows_affected = return_dataset.Tables("q_belmemex_test_event_num_mloc_tmp").Rows.Count
        Return rows_affected

    End Function


End Class
End Namespace
