' Builds and runs parameterised SELECT queries for test locations, calibration values, user-global
' rows, resolution references, alarm registrations, spectral peaks, numeric test data and test
' events. Each function takes an open connection, a two-column name/value array, a column list
' that _clsDBGlobs.BuildSelectColumns turns into the SELECT list, and a dataset. Each one fills a
' table in that dataset and returns the row count of that table. Control names such as COUNT_ONLY,
' STRUCTURE_ONLY, LIMIT_RESULTS and MIN_/MAX_GMT_EVENT change the shape of the query, and most
' other names become equality filters bound as @p plus the row index. Every call builds its own
' command and adapter, so no state is shared between calls.
Option Strict Off
Option Explicit On


Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Math
Imports System.DBNull
Imports PDL.clsDBCtl

Namespace PDL
Partial Public Class clsDBTestQrys

#Region "clsDBTestQrys Query Methods"

#Region "clsDBTestQrys test context driven queries"

    ''' <summary>
    ''' Counts or lists test locations reached from models. Model joins the asset type reference on
    ''' as_type_code, and that reference joins test locations on the type id, so one model row
    ''' yields one result row per test location of its asset type. Filters here apply to model
    ''' columns.
    ''' </summary>
    Public Function q_belmemex_test_locations_by_model_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
                                            ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean
        Dim only_structure As Boolean = False

        '*** Build the model selection where clause
        For i = 0 To UBound(sql_parameters)
            ' Rows with an empty value are skipped, so a caller can leave slots blank.
            ' Placeholders take the row index, so with COUNT_ONLY in row 0 and a column filter in
            ' row 1 the only placeholder is @p1.
            If sql_parameters(i, 1) <> "" Then
                ' Names are compared after trimming trailing blanks and upper-casing, so
                ' "count_only " also reaches the control branch. Any other name is written
                ' unchanged as a column of the model table.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If
                    Case Else
                        ' Each term ends in " and " so terms can be chained. The value is bound as
                        ' text through AddWithValue, leaving SQL Server to convert it to the
                        ' column's type.
                        sql_where_string = sql_where_string & "model." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                End Select
            End If
        Next

        ' STRUCTURE_ONLY takes precedence over COUNT_ONLY and over the filters. Because 1 = 2
        ' matches nothing, Fill creates the table with the test location columns but no rows, and
        ' the function returns 0.
        If only_structure Then
            sql_string = "Select * FROM BelmeMex_test_location where 1 = 2 "
        Else
            ' With COUNT_ONLY the result is a single row holding the count. For example, 37
            ' matches give a one-row table containing 37, and the function returns 1, so the
            ' caller must read the number from the first cell.
            If only_count Then
                sql_string = "Select count(*) FROM model" & _
                " INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_asset_type.as_type_code = model.as_type_code" & _
               " INNER JOIN BelmeMex_test_location ON BelmeMex_test_location.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id "
            Else
                sql_string = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM model" & _
                " INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_asset_type.as_type_code = model.as_type_code" & _
               " INNER JOIN BelmeMex_test_location ON BelmeMex_test_location.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id "
            End If
            If sql_where_string <> "" Then
                ' The collected terms end in " and " and are passed through
                ' ClsUtil.removeLastAndORInString before being placed after WHERE. With no filters
                ' the WHERE is left out and every joined row is returned.
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
            End If

        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        ' The caller must supply return_dataset. Fill adds a table named after the method; if the
        ' same dataset already holds a table of that name, the rows are added to it and the count
        ' below includes the earlier rows.
        sql_data_adapter.Fill(return_dataset, "q_belmemex_test_locations_by_model_id")

        q_belmemex_test_locations_by_model_id = return_dataset.Tables("q_belmemex_test_locations_by_model_id").Rows.Count

    End Function


    ''' <summary>
    ''' Handles its parameters the same way as the model-based query, but the filters name columns
    ''' of the test location table itself and no join is made.
    ''' </summary>
    Public Function q_belmemex_test_locations_by_belmemex_asset_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
                                            ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean
        Dim only_structure As Boolean = False

        '*** Build the test location selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If
                    Case Else

                        sql_where_string = sql_where_string & "BelmeMex_test_location." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))

                End Select
            End If
        Next

        If only_structure Then
            sql_string = "Select * FROM BelmeMex_test_location where 1 = 2 "
        Else
            If only_count Then
                sql_string = "Select count(*) "
            Else
                sql_string = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            sql_string = sql_string & " from BelmeMex_test_location "

            If sql_where_string <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
            End If

            ' Listings are sorted by Test_Loc_ID ascending. The count query gets no ORDER BY,
            ' since SQL Server rejects ordering by a column that is neither aggregated nor grouped
            ' when only count(*) is selected.
            If Not only_count Then sql_string = sql_string & " order by Test_Loc_ID asc"
        End If


        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "q_belmemex_test_locations_by_belmemex_asset_type")

        q_belmemex_test_locations_by_belmemex_asset_type = return_dataset.Tables("q_belmemex_test_locations_by_belmemex_asset_type").Rows.Count

    End Function


    Public Function q_belmemex_cal_val_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
                         ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '***
        '*** Purpose:   Returns a collection of records from the belmemex_calibration_values table matching 
        '***            the parameters requested in the sql_parameters array.
        '***          
        '*** Accepts:   an open sql connection, an array of calibration value table columns and values for the
        '***            where clause, an array of columns to report the results for and
        '***            a dataset object that will recieve the result set for use by the procedure
        '***            that calls this procedure.
        '***           
        '*** Returns:   a count of records returned and fills return_dataset object
        '***            that is passed in by calling function with a result set based on the 
        '***            return_columns array and rows that match the criteria in the sql_parameters array 

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter

        Dim only_count As Boolean
        Dim only_structure As Boolean = False
        Dim limit_results As Integer = 0

        '*** Build the calibration value selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        ' STRUCTURE_ONLY needs a value equal to 1, but COUNT_ONLY here is set only
                        ' by the text "true" in any letter case. A value of 1 gives "1" from
                        ' ToString, so only_count stays False and a normal listing is returned.
                        If sql_parameters(i, 1).ToString.ToLower = "true" Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If
                    ' SHOW_DATA_VALUE is accepted but adds nothing to the query. Matching it here
                    ' keeps it out of the Case Else branch, where it would become a filter on a
                    ' column of that name.
                    Case "SHOW_DATA_VALUE"

                    Case "LIMIT_RESULTS"
                        ' Only positive limits are kept; 0 or a negative value leaves
                        ' limit_results at 0 and no TOP is added. The comparison is late bound, so
                        ' a numeric string such as "5" also works.
                        If sql_parameters(i, 1) > 0 Then
                            limit_results = sql_parameters(i, 1)
                        End If
                    Case Else
                        sql_where_string = sql_where_string & "belmemex_calibration_values." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                End Select
            End If
        Next

        '*** Build the sql select statement
        If only_structure Then
            sql_string = " SELECT * FROM belmemex_calibration_values where 1 = 2 "
        Else
            If only_count Then
                sql_string = "SELECT count(*) " & "FROM belmemex_calibration_values  "
            Else
                sql_string = "SELECT "
                ' With LIMIT_RESULTS 5 this yields "SELECT  TOP 5 <columns> FROM
                ' belmemex_calibration_values ". Combined with the ORDER BY added below, the five
                ' rows kept are the most recently calibrated. The count and structure paths never
                ' reach this line, so the limit does not affect them.
                If limit_results > 0 Then sql_string &= " TOP " & limit_results & " "
                sql_string = sql_string & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM belmemex_calibration_values "
            End If

            '*** Build the where clause
            If sql_where_string <> "" Then
                sql_string = sql_string & " WHERE " & ClsUtil.removeLastAndORInString(sql_where_string)
            End If
            ' Lists newest calibration first. As in the other methods, the count query is left
            ' unordered because count(*) cannot be ordered by a plain column.
            If Not only_count Then sql_string = sql_string & " ORDER BY date_calibrated DESC"

        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "q_belmemex_cal_val_list")

        q_belmemex_cal_val_list = return_dataset.Tables("q_belmemex_cal_val_list").Rows.Count


    End Function

    ''' <summary>
    ''' Lists aa_user_global rows joined to asset on lc_aa_tmp_id = user_g_aa_id, limited to assets
    ''' whose UUID appears in the asset_UUID column of the first table of asset_filter_dataset. Only
    ''' the two control names are read from sql_parameters; any other name has no effect on the
    ''' query.
    ''' </summary>
    Public Function q_belmemex_aa_user_global_by_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
                                 ByVal return_columns(,) As Object, Optional asset_filter_dataset As DataSet = Nothing, _
                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean
        Dim only_structure As Boolean = False
        Dim asset_where_clause As String
        Dim RowCount_Return_Max As Integer

        '*** Build the asset selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If

                End Select
            End If
        Next

        '*** Build the sql select statement
        sql_string = "SELECT  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global inner join asset on asset.lc_aa_tmp_id=aa_user_global.user_g_aa_id"

        '***
        If only_structure Then
            ' The false condition is appended to the joined SELECT, so the empty table has exactly
            ' the requested return columns rather than every column of one table.
            sql_string = sql_string & " where 1 = 2"
        Else

            '*** Filter on the list of asset UUIDs in asset_filter_dataset
            If asset_filter_dataset.Tables(0).Rows.Count > 0 Then
                asset_where_clause = "("
                For i = 0 To asset_filter_dataset.Tables(0).Rows.Count - 1
                    ' UUIDs are written into the SQL as quoted literals with each single quote
                    ' doubled. For rows holding A and B, the loop yields "((asset.UUID = 'A') or
                    ' (asset.UUID = 'B') or "; the trailing " or " is then removed and the closing
                    ' parenthesis added.
                    asset_where_clause = asset_where_clause & "(asset.UUID = '" & asset_filter_dataset.Tables(0).Rows(i)("asset_UUID").ToString.Replace("'", "''") & "') or "
                Next
                asset_where_clause = ClsUtil.removeLastAndORInString(asset_where_clause) & ")"
                sql_string = sql_string & " where " & asset_where_clause
            End If

        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        ' Fill starts at record 0 and takes at most RowCount_Return_Max records. That variable is
        ' never assigned here, so it stays 0, which the adapter treats as no upper limit.
        sql_data_adapter.Fill(return_dataset, 0, RowCount_Return_Max, "q_belmemex_aa_user_global_by_asset")

        q_belmemex_aa_user_global_by_asset = return_dataset.Tables("q_belmemex_aa_user_global_by_asset").Rows.Count

    End Function

    ''' <summary>
    ''' Returns resolution reference rows filtered on columns of ref_BelmeMex_mloc_resolution.
    ''' </summary>
    Public Function q_belmemex_mloc_resolution(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
                                            ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean
        Dim only_structure As Boolean = False

        '*** Build the resolution selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If
                    Case Else
                        ' Every name other than the two control names becomes an equality filter
                        ' on a column of the resolution reference table. The value is bound as
                        ' text.
                        sql_where_string = sql_where_string & "ref_BelmeMex_mloc_resolution." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                End Select
            End If
        Next

        If only_structure Then
            sql_string = "Select * FROM ref_BelmeMex_mloc_resolution where 1 = 2 "
        Else
            If only_count Then
                sql_string = "Select count(*) " & "FROM ref_BelmeMex_mloc_resolution  "
            Else
                ' No ORDER BY is added, so rows come back in whatever order the server returns
                ' them.
                sql_string = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_mloc_resolution  "
            End If
            If sql_where_string <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
            End If

        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "q_belmemex_mloc_resolution")

        q_belmemex_mloc_resolution = return_dataset.Tables("q_belmemex_mloc_resolution").Rows.Count

    End Function
#End Region

    ''' <summary>
    ''' Joins asset to meas_location by asset UUID, then to spa_alarm_reg on both meas_loc_site and
    ''' the measurement location UUID. Filters, all on asset columns, therefore select the alarm
    ''' registrations of the matching assets' measurement locations. There is no STRUCTURE_ONLY
    ''' option here.
    ''' </summary>
    Public Function q_belmemex_spa_alarm_reg_table(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
                                         ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '*** Returns a collection of records from the spa_alarm_reg table matching 
        '*** the parameters requested in the sql params 
        '***************************************************************************************
        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean = False
        '*** Build the asset selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        ' The comparison with "1" is late bound, so both the text "1" and the
                        ' number 1 switch on the count.
                        If sql_parameters(i, 1) = "1" Then only_count = True
                    Case "LC_ISPENDING"
                        ' LC_ISPENDING becomes an equality filter on the asset column named
                        ' exactly as the caller wrote it, the same as in the Case Else branch.
                        If Not sql_parameters(i, 1) = "" Then
                            sql_where_string = sql_where_string & "asset." & sql_parameters(i, 0) & " = @p" & i & " and "
                            sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        End If
                    Case Else
                        sql_where_string = sql_where_string & "asset." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                End Select
            End If
        Next
        If only_count Then
            sql_string = "Select count(*) "
        Else
            ' DISTINCT collapses duplicate rows that the joins can produce, for example when only
            ' asset columns are requested and one asset has several alarm rows. count(*) does not
            ' deduplicate, so the count can exceed the row count of the listing.
            sql_string = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql_string = sql_string & " FROM asset INNER JOIN meas_location ON asset.UUID = meas_location.asset_UUID INNER JOIN spa_alarm_reg ON meas_location.meas_loc_site = spa_alarm_reg.meas_loc_site AND meas_location.UUID = spa_alarm_reg.meas_loc_UUID "
        If sql_where_string <> "" Then
            sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
        End If
        If Not only_count Then sql_string = sql_string & " order by spa_alarm_reg.lc_display_ordering_seq "

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        ' The table is named spa_alarm_reg rather than after the method, so callers read
        ' Tables("spa_alarm_reg").
        sql_data_adapter.Fill(return_dataset, "spa_alarm_reg")
        q_belmemex_spa_alarm_reg_table = return_dataset.Tables("spa_alarm_reg").Rows.Count
    End Function




    ''' <summary>
    ''' Lists spectral peak rows for the measurement locations of matching assets, joined the same
    ''' way as the alarm registration query. Names other than the four control names filter asset
    ''' columns.
    ''' </summary>
    Public Function q_belmemex_spa_peak_table(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
                                         ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '*** Returns a collection of records from the spa_peak table that were recorded in the period between min and max dates passed in
        '*** parameters requested in the sql params 
        '***************************************************************************************
        Dim sql_string As String = ""
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim only_count As Boolean
        Dim only_structure As Boolean = False

        '*** Build the spa_peak selection where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_structure = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' MIN_GMT_EVENT and MAX_GMT_EVENT are inclusive bounds on gmt_event.
                        ' Passing both gives a closed range, while passing one leaves the other
                        ' side open. The values are sent as text for SQL Server to convert.
                        sql_where_string = sql_where_string & "BelmeMex_spa_peak.gmt_event >= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                    Case "MAX_GMT_EVENT"
                        sql_where_string = sql_where_string & "BelmeMex_spa_peak.gmt_event <= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                    Case Else
                        sql_where_string = sql_where_string & "asset." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                End Select
            End If
        Next

        '*** Build the sql select statement
        If only_structure Then
            sql_string = "Select * FROM BelmeMex_spa_peak where 1 = 2"
        Else
            ' The ORDER BY is held separately so that only the listing receives it. A count(*)
            ' query ordered by gmt_event would be rejected by the server.
            Dim order_by As String = ""
            Dim select_string As String
            If only_count Then
                select_string = " count(*) "
            Else
                select_string = _clsDBGlobs.BuildSelectColumns(return_columns, "")
                ' Sorts newest events first, so the most recent peaks lead the table.
                order_by = " ORDER BY BelmeMex_spa_peak.gmt_event DESC"
            End If

            sql_string = "SELECT " & select_string & " FROM asset INNER JOIN meas_location ON asset.UUID = meas_location.asset_UUID INNER JOIN BelmeMex_spa_peak ON meas_location.meas_loc_site = BelmeMex_spa_peak.meas_loc_site AND meas_location.UUID = BelmeMex_spa_peak.meas_loc_UUID "
            If sql_where_string <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
            End If
            sql_string = sql_string & order_by
        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection

        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "q_belmemex_spa_peak_table")

        q_belmemex_spa_peak_table = return_dataset.Tables("q_belmemex_spa_peak_table").Rows.Count
    End Function


    ''' <summary>
    ''' Lists numeric test data rows joined to their test event and to the measurement location
    ''' reference. Only the names handled below are read from sql_parameters, and any other name is
    ''' dropped without adding a filter.
    ''' </summary>
    Public Function q_belmemex_export_test_event_num_data(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
                                          ByVal return_columns(,) As Object,
                                          ByVal asset_list_dataset As DataSet,
                                          Optional ByVal ml_types_dataset As DataSet = Nothing,
                                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter

        Dim only_count As Boolean


        '*** Build the search where clause
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            only_count = True
                        End If
                    Case "MIN_GMT_EVENT"
                        sql_where_string = sql_where_string & "BelmeMex_test_event.gmt_event >= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                    Case "MAX_GMT_EVENT"
                        sql_where_string = sql_where_string & "BelmeMex_test_event.gmt_event <= @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                    ' Asset identifiers filter the test event table, and event bounds are
                    ' inclusive as in the peak query. Column names are written as the caller
                    ' passed them, not in their upper-cased form.
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sql_where_string = sql_where_string & "BelmeMex_test_event." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                    Case "ML_DB_ID", "ML_DB_SITE", "ML_TYPE_CODE"
                        ' Measurement location identifiers and type code filter the measurement
                        ' location reference joined on belmemex_mloc_id.
                        sql_where_string = sql_where_string & "ref_belmemex_meas_loc." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))

                End Select
            End If
        Next
        '*** Build the sql select statement
        If only_count Then
            ' There is no STRUCTURE_ONLY here, and the count has no DISTINCT, so it counts joined
            ' rows rather than distinct listing rows.
            sql_string = "Select count(*) "
        Else
            sql_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' Numeric data rows match their test event on all four columns test_type_id, asset_UUID,
        ' belmemex_as_sect_id and gmt_event. DISTINCT drops identical result rows.
        sql_string = sql_string & " FROM BelmeMex_test_event_num_data INNER JOIN BelmeMex_test_event ON BelmeMex_test_event_num_data.test_type_id = BelmeMex_test_event.test_type_id AND BelmeMex_test_event_num_data.asset_UUID = BelmeMex_test_event.asset_UUID AND BelmeMex_test_event_num_data.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND BelmeMex_test_event_num_data.gmt_event = BelmeMex_test_event.gmt_event INNER JOIN ref_BelmeMex_meas_loc ON BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id "
        If sql_where_string <> "" Then
            sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_where_string)
        End If


        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        ' No ORDER BY is added, so rows arrive in server order.
        sql_data_adapter.Fill(return_dataset, "q_belmemex_export_test_event_num_data")
        q_belmemex_export_test_event_num_data = return_dataset.Tables("q_belmemex_export_test_event_num_data").Rows.Count
    End Function



#End Region

    ''' <summary>
    ''' The tests of a site's assets in a given test status (getAssetWithUnsavedNetworkTests: lc_test_status 0, the
    ''' network tests not saved yet), newest first, with the asset and the test's name. SEGMENT_SITE filters on the
    ''' site of the asset's segment, every other name on a test event column.
    ''' </summary>
    Public Function q_belmemex_asset_unsaved_network_tests(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_where As String = ""
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter

        For i As Integer = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "SEGMENT_SITE"
                        ' SEGMENT_SITE is the only name mapped to a column outside the test event
                        ' table, and it is checked before any column name is used.
                        sql_where &= "asset_on_segment.segment_site = @p" & i & " and "
                    Case Else
                        ' Other names are trimmed and wrapped in brackets, with any "]" doubled so
                        ' the name stays one identifier; "lc_test_status" becomes
                        ' [lc_test_status]. COUNT_ONLY and STRUCTURE_ONLY have no special meaning
                        ' here and would also become column filters.
                        sql_where &= "belmemex_test_event.[" & Replace(Trim(sql_parameters(i, 0)), "]", "]]") & "] = @p" & i & " and "
                End Select
                ' A placeholder is bound for each non-empty row whatever branch built its term, so
                ' every @p in the WHERE clause has a matching value.
                sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
            End If
        Next

        ' The inner join to asset_on_segment gives one row per segment row of the asset. The LEFT
        ' JOIN keeps events whose test_type_id has no reference row, returning null in the test
        ' type columns.
        Dim sql_string As String = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
            " FROM belmemex_test_event INNER JOIN asset ON asset.UUID = belmemex_test_event.asset_UUID" &
            " INNER JOIN asset_on_segment ON asset_on_segment.asset_UUID = asset.UUID" &
            " LEFT JOIN ref_belmemex_test_type ON ref_belmemex_test_type.test_type_id = belmemex_test_event.test_type_id"
        If sql_where <> "" Then sql_string &= " WHERE " & ClsUtil.removeLastAndORInString(sql_where)
        sql_string &= " ORDER BY belmemex_test_event.gmt_event DESC"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "q_belmemex_asset_unsaved_network_tests")
        Return return_dataset.Tables("q_belmemex_asset_unsaved_network_tests").Rows.Count
    End Function

End Class
End Namespace
