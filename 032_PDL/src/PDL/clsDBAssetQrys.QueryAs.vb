Namespace PDL
Partial Public Class clsDBAssetQrys

    ''' <summary>
    ''' Shared helper that supplies BuildSelectColumns and GetCountOnly to every query in this
    ''' class.
    ''' </summary>
    Dim _clsDBGlobs As New clsDBGlobals


    ''' <summary>
    ''' Query for ASSET level information.  Either return records or a count of records found
    ''' </summary>
    ''' <param name="sql_connection">Open database connection</param>
    ''' <param name="sql_parameters">Array containing name of fields to query against and the value to test. 
    ''' Field names must be the fields on either asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  
    ''' Join must exist in database query between fields in model_id and model_db_id.</param>
    ''' <param name="return_columns">Array containing either column names or other non-standard SQL related commands.  Column names must be valid columns on 
    ''' asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  Other commands columds include COUNT_ONLY as 1 or 0.
    ''' If COUNT_ONLY = 1, then only the count of records is returned, not the records themselves.  
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0
    ''' If specified, COUNT_ONLY must be the first entry i the array</param>
    ''' <param name="return_dataset">If COUNT_ONLY = true, then the returned RecordSet contains only a count with the column name of ASSET_RECORD_COUNT. 
    ''' If COUNT_ONLY = false, then the returned recordset contains the columns specified in the return_columns parameter.
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0.
    ''' If specified, COUNT_ONLY must be the first entry in the array</param>
    ''' <returns>Integer.  Returns either the count of records that match the query parameters or the recordset of records that match the query parameters</returns>
    ''' <remarks>date:02/23/09</remarks>
    Public Function query_as(ByVal sql_connection As System.Data.SqlClient.SqlConnection,
                                       ByVal sql_parameters(,) As Object,
                                       ByVal return_columns(,) As Object,
                                       Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim l_SQL As String
        Dim l_where_or_extension As String = ""
        Dim l_cntr As Integer
        Dim l_return_count As Integer
        Dim l_count_only As Boolean
        Dim l_structure_only As Boolean
        Dim l_zero_records As Integer
        Dim tmp_sql_command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim data_adapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter


        Try
            'Loop thru the sql_paramters array and build the where extension for sql statement
            'INCLUDE RECORDS WHERE FIELD = Parameter value
            For l_cntr = 0 To sql_parameters.GetUpperBound(0)
                'make sure value is not the empty string
                If Not (sql_parameters(l_cntr, 1) = "") Then
                    ' Names are matched case-insensitively with trailing spaces ignored.
                    ' COUNT_ONLY and STRUCTURE_ONLY only switch flags on and add no filter, so
                    ' their position in the array and any duplicates do not matter.
                    Select Case UCase(RTrim(CStr(sql_parameters(l_cntr, 0))))
                        Case "COUNT_ONLY"
                            ' The value is compared with 1 through late binding, so 1 and "1" both
                            ' count. Other numbers leave the flag off, and a non-numeric string
                            ' raises a cast error.
                            If sql_parameters(l_cntr, 1) = 1 Then l_count_only = True
                        Case "STRUCTURE_ONLY"
                            If sql_parameters(l_cntr, 1) = 1 Then l_structure_only = True
                        Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                            ' Only these three names reach this branch, and they filter asset
                            ' rather than asset_on_segment.
                            l_where_or_extension = l_where_or_extension & "asset." & sql_parameters(l_cntr, 0) & "='" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                        Case Else
                            ' Any other name filters a column of asset_on_segment. The name is
                            ' bracket-quoted and the value has its quotes doubled.
                            l_where_or_extension = l_where_or_extension & "asset_on_segment." & QuoteSqlIdentifier(sql_parameters(l_cntr, 0)) & "='" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                    End Select
                End If
            Next

            'BUILD THE SELECT....Return count ONLY OR all values
            'Build the select (or select count(*))
            If l_count_only Then
                l_SQL = "SELECT count (*) "
            Else
                l_SQL = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            ' The trailing "ON asset_model.asset_UUID = asset.UUID" closes the RIGHT OUTER JOIN
            ' after asset_model. Everything between forms one nested join in which model and
            ' asset_model are optional. The INNER JOINs to ref_BelmeMex_asset_type and
            ' ref_BelmeMex_asset_class drop rows that have no matching type and class.
            l_SQL = l_SQL & " FROM model INNER JOIN asset_model ON model.model_db_site = asset_model.model_db_site AND model.model_db_id = asset_model.model_db_id AND model.model_id = asset_model.model_id RIGHT OUTER JOIN health_level_type " &
                      " INNER JOIN asset ON health_level_type.health_lev_type_code=asset.lc_health_level_id " &
                      " RIGHT OUTER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " &
                      " LEFT OUTER JOIN as_readiness_type ON asset.asr_db_id = as_readiness_type.asr_db_id AND asset.asr_db_site = as_readiness_type.asr_db_site AND asset.asr_type_code = as_readiness_type.asr_type_code " &
                      " LEFT OUTER JOIN asset_type ON asset.as_db_id = asset_type.as_db_id AND asset.as_db_site = asset_type.as_db_site AND asset.as_type_code = asset_type.as_type_code " &
                      " INNER JOIN ref_BelmeMex_asset_type ON asset_type.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset_type.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset_type.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
                      " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id" &
                      " ON asset_model.asset_UUID = asset.UUID" &
                      " LEFT OUTER JOIN manufacturer ON asset.lc_manu_id = manufacturer.lc_manu_id " &
                      " left join ref_asset_type_options on ref_asset_type_options.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id "

            If l_structure_only Then
                ' 1 = 2 is never true, so no rows come back but Fill still builds the table's
                ' columns. The filters are ignored in this case, and a count gives 0.
                l_SQL = l_SQL & " where 1 = 2"
            Else
                If Not l_where_or_extension = "" Then
                    ' Every condition was appended with a trailing " and ", and the list goes
                    ' through removeLastAndORInString before use. With no filters, all joined rows
                    ' are returned.
                    l_SQL = l_SQL & " where " & ClsUtil.removeLastAndORInString(l_where_or_extension)
                End If
            End If

            If l_count_only Then
                ' The record count for the built statement comes from the shared helper.
                ' return_columns is not used in this path.
                l_return_count = _clsDBGlobs.GetCountOnly(sql_connection, l_SQL, True, l_zero_records)
                Return l_return_count
            Else
                'set up a SqlDataAdapter to fill the DataSet with Asset information
                tmp_sql_command.CommandText = l_SQL
                tmp_sql_command.Connection = sql_connection
                data_adapter.SelectCommand = tmp_sql_command
                'fill the table
                data_adapter.Fill(return_dataset, "asset")

                ' Counts the first table in the dataset, which is "asset" only when the caller's
                ' dataset starts empty. Fill adds to any existing "asset" table.
                Return (return_dataset.Tables(0).Rows.Count)
            End If

        Catch ex As Exception
            ' Exceptions reach the caller here, unlike query_as_num_data, which swallows them.
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns rows of asset whose UUID is listed in the asset_UUID column of asset_list_dataset's
    ''' first table, tested together with rstat_type_code = 1. COUNT_ONLY is the only entry read
    ''' from sql_parameters; every other entry is ignored. There is no Try, so errors propagate.
    ''' </summary>
    Public Function query_as_by_watch_list(ByVal sql_connection As System.Data.SqlClient.SqlConnection,
                                              ByVal sql_parameters(,) As Object,
                                              ByVal return_columns(,) As Object,
                                              Optional ByVal asset_list_dataset As System.Data.DataSet = Nothing,
                                              Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim l_SQL As String = ""
        Dim l_where_or_extension As String = ""

        Dim l_cntr As Integer
        Dim l_return_count As Integer
        Dim l_count_only As Boolean
        Dim l_zero_records As Integer
        Dim tmp_sql_command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim data_adapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter


        ' sql_parameters is two-dimensional: column 0 holds a name and column 1 a value. An empty
        ' first dimension gives -1, and the loop does nothing.
        Dim l_upper_bound_of_array As Integer = sql_parameters.GetUpperBound(0)

        'Loop thru the sql_paramters array and build string needed for query based on sql_connection parameters
        For l_cntr = 0 To l_upper_bound_of_array
            'make sure value is not the empty string

            If Not (sql_parameters(l_cntr, 1) = "") Then

                Select Case UCase(RTrim(CStr(sql_parameters(l_cntr, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(l_cntr, 1) = 1 Then l_count_only = True

                End Select
            End If
        Next

        ' Each row of the first table adds one UUID test, and " or " goes only between tests, so
        ' there is no trailing connector. For example, two rows give "(asset.UUID ='a') or
        ' (asset.UUID ='b')".
        If asset_list_dataset IsNot Nothing Then
            For l_cntr = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
                ' Single quotes in the UUID are doubled so that the value stays inside its string
                ' literal.
                l_where_or_extension = l_where_or_extension & " (asset.UUID ='" & Replace(asset_list_dataset.Tables(0).Rows(l_cntr).Item("asset_UUID").ToString, "'", "''") & "') "
                If l_cntr < (asset_list_dataset.Tables(0).Rows.Count - 1) Then l_where_or_extension = l_where_or_extension & " or "
            Next
        End If

        'Build the select (or select count(*))


        If Not l_count_only Then
            l_SQL = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset "
        Else
            l_SQL = "SELECT count(*) FROM asset "
        End If

        ' With no watch-list rows there is no WHERE clause at all, not even the rstat_type_code
        ' test, so the query covers every row of asset.
        If Not l_where_or_extension = "" Then l_SQL = l_SQL & " where " & ClsUtil.removeLastAndORInString(l_where_or_extension) & " and (asset.rstat_type_code) = 1"

        If l_count_only Then
            l_return_count = _clsDBGlobs.GetCountOnly(sql_connection, l_SQL, True, l_zero_records)
            Return l_return_count
        Else
            'set up a SqlDataAdapter to fill the DataSet with Asset information
            tmp_sql_command.CommandText = l_SQL
            tmp_sql_command.Connection = sql_connection
            data_adapter.SelectCommand = tmp_sql_command
            'fill the table
            data_adapter.Fill(return_dataset, "query_as_by_watch_list")

            ' Reads the table by name, so tables the caller already holds do not affect the count.
            Return (return_dataset.Tables("query_as_by_watch_list").Rows.Count)
        End If
    End Function

    ''' <summary>
    ''' Query for ASSET level information (and include the asset's location.  Either return records or a count of records found
    ''' </summary>
    ''' <param name="sql_connection">Open database connection</param>
    ''' <param name="sql_parameters">Array containing name of fields to query against and the value to test. 
    ''' Field names must be the fields on either asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  
    ''' Join must exist in database query between fields in model_id and model_db_id.</param>
    ''' <param name="return_columns">Array containing either column names or other non-standard SQL related commands.  Column names must be valid columns on 
    ''' asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  Other commands columds include COUNT_ONLY as 1 or 0.
    ''' If COUNT_ONLY = 1, then only the count of records is returned, not the records themselves.  
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0
    ''' If specified, COUNT_ONLY must be the first entry i the array</param>
    ''' <param name="return_dataset">If COUNT_ONLY = true, then the returned RecordSet contains only a count with the column name of ASSET_RECORD_COUNT. 
    ''' If COUNT_ONLY = false, then the returned recordset contains the columns specified in the return_columns parameter.
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0.
    ''' If specified, COUNT_ONLY must be the first entry in the array</param>
    ''' <returns>Integer.  Returns either the count of records that match the query parameters or the recordset of records that match the query parameters</returns>
    ''' <remarks>date:02/23/09</remarks>
    Public Function query_as_with_location(ByVal sql_connection As System.Data.SqlClient.SqlConnection,
                                               ByVal sql_parameters(,) As Object,
                                               ByVal return_columns(,) As Object,
                                               Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim l_SQL As String
        Dim l_where_or_extension As String = ""

        Dim l_cntr As Integer
        Dim l_return_count As Integer
        Dim l_count_only As Boolean
        Dim l_structure_only As Boolean
        Dim tmp_sql_command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim data_adapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter


        Try
            'Loop thru the sql_paramters array and build the where extension for sql statement
            'INCLUDE RECORDS WHERE FIELD = Parameter value
            For l_cntr = 0 To sql_parameters.GetUpperBound(0)
                'make sure value is not the empty string
                If Not (sql_parameters(l_cntr, 1) = "") Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l_cntr, 0))))
                        Case "COUNT_ONLY"
                            If sql_parameters(l_cntr, 1) = 1 Then l_count_only = True
                        Case "STRUCTURE_ONLY"
                            If sql_parameters(l_cntr, 1) = 1 Then l_structure_only = True
                        ' ASSET_UUID maps to asset.UUID. Every other name is taken as a column of
                        ' asset.
                        Case "ASSET_UUID"
                            l_where_or_extension = l_where_or_extension & "asset.UUID='" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                        Case Else
                            l_where_or_extension = l_where_or_extension & "asset." & QuoteSqlIdentifier(sql_parameters(l_cntr, 0)) & "='" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                    End Select
                End If
            Next

            'BUILD THE SELECT....Return count ONLY OR all values
            'Build the select (or select count(*))
            If l_count_only Then
                ' Counts rows of asset alone, without the joins used for the record query, so the
                ' count can differ from the number of rows the record query fills.
                l_SQL = "SELECT count(*) from asset "
            Else

                ' asset is the preserved side of the RIGHT OUTER JOIN. The
                ' ref_BelmeMex_asset_type/asset_type pair is a nested join that is left-joined, so
                ' an asset with no model or type still returns a row.
                l_SQL = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset_model INNER JOIN model ON asset_model.model_db_site = model.model_db_site AND asset_model.model_db_id = model.model_db_id AND asset_model.model_id = model.model_id RIGHT OUTER JOIN asset   INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code ON asset_model.asset_UUID = asset.UUID LEFT OUTER JOIN ref_BelmeMex_asset_type   INNER JOIN asset_type ON ref_BelmeMex_asset_type.as_db_site = asset_type.as_db_site AND ref_BelmeMex_asset_type.as_db_id = asset_type.as_db_id AND      ref_BelmeMex_asset_type.as_type_code = asset_type.as_type_code ON asset.as_db_id = asset_type.as_db_id AND      asset.as_db_site = asset_type.as_db_site AND asset.as_type_code = asset_type.as_type_code  LEFT OUTER JOIN as_readiness_type ON asset.asr_db_id = as_readiness_type.asr_db_id AND asset.asr_db_site = as_readiness_type.asr_db_site AND asset.asr_type_code = as_readiness_type.asr_type_code  LEFT OUTER JOIN manufacturer ON asset.lc_manu_id = manufacturer.lc_manu_id left join ref_asset_type_options on ref_asset_type_options.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id "
            End If

            If l_structure_only Then
                ' As in query_as: column structure only, no rows, and the filters are dropped.
                l_SQL = l_SQL & " where 1 = 2"
            Else
                If Not l_where_or_extension = "" Then l_SQL = l_SQL & " where " & ClsUtil.removeLastAndORInString(l_where_or_extension)
            End If

            If l_count_only Then
                l_return_count = _clsDBGlobs.GetCountOnly(sql_connection, l_SQL, False, 0)
                Return l_return_count
            Else
                'set up a SqlDataAdapter to fill the DataSet with asset information
                tmp_sql_command.CommandText = l_SQL
                tmp_sql_command.Connection = sql_connection
                data_adapter.SelectCommand = tmp_sql_command
                'fill the table
                data_adapter.Fill(return_dataset, "asset")
                Return (return_dataset.Tables(0).Rows.Count)
            End If
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Queries for numerical data for the specified asset.  Includes engineering unit and properties and groups information.
    ''' </summary>
    ''' <param name="sql_connection">Open database connection</param>
    ''' <param name="sql_parameters">Array containing name of fields to query against and the value to test. 
    ''' Field names must be the fields on either asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  
    ''' Join must exist in database query between fields in model_id and model_db_id.</param>
    ''' <param name="return_columns">Array containing either column names or other non-standard SQL related commands.  Column names must be valid columns on 
    ''' asset, ref_BelmeMex_asset_class, ref_BelmeMex_asset_type, as_readiness_type.  Other commands columds include COUNT_ONLY as 1 or 0.
    ''' If COUNT_ONLY = 1, then only the count of records is returned, not the records themselves.  
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0
    ''' If specified, COUNT_ONLY must be the first entry i the array</param>
    ''' <param name="return_dataset">If COUNT_ONLY = true, then the returned RecordSet contains only a count with the column name of ASSET_RECORD_COUNT. 
    ''' If COUNT_ONLY = false, then the returned recordset contains the columns specified in the return_columns parameter.
    ''' If this parameter is missing or COUNT_ONLY is not specified, then the default return value is 0.
    ''' If specified, COUNT_ONLY must be the first entry in the array</param>
    ''' <returns>Integer.  Returns either the count of records that match the query parameters or the recordset of records that match the query parameters</returns>
    ''' <remarks></remarks>
    Public Function query_as_num_data(ByVal sql_connection As System.Data.SqlClient.SqlConnection,
                                     ByVal sql_parameters(,) As Object,
                                     ByVal return_columns(,) As Object,
                                     Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim l_SQL As String
        Dim l_where_or_extension As String = ""
        Dim l_cntr As Integer
        Dim l_return_count As Integer
        Dim l_count_only As Boolean
        Dim tmp_sql_command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim data_adapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter
        Dim l_eam_uuid_in_criteria As Boolean = False


        ' Errors in this method are caught and dropped, so the caller gets 0, or whatever count
        ' was set before the failure, instead of an exception.
        Try
            For l_cntr = 0 To sql_parameters.GetUpperBound(0)
                'make sure value is not the empty string
                If Not (sql_parameters(l_cntr, 1) = "") Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l_cntr, 0))))
                        Case "COUNT_ONLY"
                            If sql_parameters(l_cntr, 1) = 1 Then l_count_only = True
                        Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                            l_where_or_extension = l_where_or_extension & "asset." & sql_parameters(l_cntr, 0) & " = '" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                        Case "UUID"
                            l_where_or_extension = l_where_or_extension & "asset_num_data.asset_UUID = '" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                        Case "EAM_UUID"
                            ' The flag makes the record query join the segment tables that define
                            ' eam_on_segment.
                            l_where_or_extension = l_where_or_extension & "eam_on_segment.eam_uuid = '" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                            l_eam_uuid_in_criteria = True
                        Case "AN_TYPE_CODE_LIST"
                            ' The value is a comma-separated list. For example, "A, 'B''s'"
                            ' becomes "'A', 'B''s'".
                            l_where_or_extension = l_where_or_extension & "asset_num_data.an_type_code  in ( " & BuildSqlInList(sql_parameters(l_cntr, 1)) & ") and "
                        Case Else
                            l_where_or_extension = l_where_or_extension & "asset_num_data." & QuoteSqlIdentifier(sql_parameters(l_cntr, 0)) & " = '" & EscapeSqlValue(sql_parameters(l_cntr, 1)) & "' and "
                    End Select
                End If
            Next

            'BUILD THE SELECT....Return count ONLY OR all values
            'Build the select (or select count(*))
            If l_count_only Then
                ' Counts over the same joins as the record query, which the filters name.
                l_SQL = "Select count(*) "
            Else
                ' display_value is always the first column, ahead of return_columns.
                l_SQL = "SELECT asset_num_data.data_value as display_value, " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            l_SQL = l_SQL & " FROM ref_belmemex_grp_as_nc_type  INNER JOIN asset_num_data   " &
                      " LEFT JOIN as_num_dat_type ON asset_num_data.an_db_site = as_num_dat_type.an_db_site AND asset_num_data.an_db_id = as_num_dat_type.an_db_id AND asset_num_data.an_type_code = as_num_dat_type.an_type_code   " &
                     " LEFT JOIN eng_unit_type ON asset_num_data.eu_db_site = eng_unit_type.eu_db_site AND asset_num_data.eu_db_id = eng_unit_type.eu_db_id AND asset_num_data.eu_type_code = eng_unit_type.eu_type_code    " &
                     " LEFT JOIN eng_unit_enum ON eng_unit_type.eu_db_site =eng_unit_enum.eu_db_site AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code     " &
                     " LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code    " &
                     "INNER JOIN ref_belmemex_as_nc_type ON  asset_num_data.an_db_site = ref_belmemex_as_nc_type.anc_db_site AND asset_num_data.an_db_id =ref_belmemex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = ref_belmemex_as_nc_type.anc_type_code    " &
                     "INNER JOIN asset ON asset_num_data.asset_UUID = asset.UUID " &
                     " ON ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id AND ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code AND ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id      AND ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site " &
                     " INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id" &
                     " left join ref_BelmeMex_asset_NP_num_props ON asset_num_data.eu_db_site = ref_BelmeMex_asset_NP_num_props.eu_db_site AND asset_num_data.eu_db_id = ref_BelmeMex_asset_NP_num_props.eu_db_id AND asset_num_data.eu_type_code = ref_BelmeMex_asset_NP_num_props.eu_type_code  and      asset_num_data.an_db_site = ref_BelmeMex_asset_NP_num_props.an_db_site AND asset_num_data.an_db_id = ref_BelmeMex_asset_NP_num_props.an_db_id AND asset_num_data.an_type_code = ref_BelmeMex_asset_NP_num_props.an_type_code and      ref_BelmeMex_asset_NP_num_props.belmemex_as_type_id = ref_BelmeMex_grp_as_nc_type.belmemex_as_type_id "

            ' eam_on_segment exists in the query only through these joins, so the EAM_UUID
            ' filter depends on this flag being set.
            If l_eam_uuid_in_criteria Then
                ' The select above ends with a space, so this text can follow it directly.
                l_SQL = l_SQL & "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " &
                                "left join eam_on_segment on asset_on_segment.segment_UUID = eam_on_segment.segment_UUID  "
            End If

            ' Each condition already ends in " and ", which joins straight onto the fixed tests,
            ' so no trimming is needed. With no filters, the rstat_type_code and num_or_chr tests
            ' are left out as well.
            If Not l_where_or_extension = "" Then
                ' Limits the result to rows with rstat_type_code 1 whose ref_belmemex_as_nc_type
                ' marks them numeric ('N').
                l_SQL = l_SQL & " where " & l_where_or_extension & " asset_num_data.rstat_type_code = 1 And ref_belmemex_as_nc_type.num_or_chr = 'N' "
            End If

            If l_count_only Then
                l_return_count = _clsDBGlobs.GetCountOnly(sql_connection, l_SQL, False, 0)
            Else
                ' The ordering is added only to the record query, so rows come grouped by group_id
                ' and then by ordering_seq.
                l_SQL = l_SQL & " ORDER BY ref_belmemex_grp_as_nc_type.group_id, ref_belmemex_grp_as_nc_type.ordering_seq"
                'set up a SqlDataAdapter to fill the DataSet with asset numerical data
                tmp_sql_command.CommandText = l_SQL
                tmp_sql_command.Connection = sql_connection
                data_adapter.SelectCommand = tmp_sql_command
                'fill the table
                data_adapter.Fill(return_dataset, "as_num_data")
                ' Reads the table by name, like query_as_by_watch_list.
                l_return_count = return_dataset.Tables("as_num_data").Rows.Count
            End If

        Catch ex As Exception

        End Try

        ' This is also reached after a swallowed exception, so a return of 0 does not prove that
        ' no rows matched.
        Return l_return_count
    End Function

    ''' <summary>
    ''' Only strings have their single quotes doubled, so "it's" becomes "it''s". Other types are
    ''' returned unchanged and are later joined into the SQL through their default string form.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal value As Object) As Object
        If TypeOf value Is String Then Return Replace(CStr(value), "'", "''")
        Return value
    End Function

    Private Shared Function QuoteSqlIdentifier(ByVal value As Object) As String
        ' Trims the name and doubles closing brackets, so " my]col " becomes "[my]]col]".
        Return "[" & Trim(CStr(value)).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Splits on every comma, so an item cannot contain a comma itself. Bare items and items
    ''' already in quotes give the same result.
    ''' </summary>
    Private Shared Function BuildSqlInList(ByVal value As Object) As String
        Dim l_items() As String = CStr(value).Split(","c)
        For l_idx As Integer = 0 To l_items.Length - 1
            Dim l_item As String = Trim(l_items(l_idx))
            ' The length test keeps a lone "'" from being treated as a quoted empty item.
            If l_item.Length >= 2 AndAlso l_item.StartsWith("'") AndAlso l_item.EndsWith("'") Then
                ' Removes the outer quotes and collapses doubled quotes, so the next line does not
                ' double them a second time.
                l_item = l_item.Substring(1, l_item.Length - 2).Replace("''", "'")
            End If
            l_items(l_idx) = "'" & l_item.Replace("'", "''") & "'"
        Next
        Return String.Join(", ", l_items)
    End Function


End Class
End Namespace
