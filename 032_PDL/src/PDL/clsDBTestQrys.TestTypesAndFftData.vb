' Builds and runs parameterized SELECT queries for test-type lookups, FFT data, measurement events
' and measurement locations. Each method fills one named table in the caller's DataSet and returns
' that table's row count. Every method reads sql_parameters as rows of filter name and value. It
' skips rows with empty values and turns the rest into conditions whose parameters are named @p
' plus the row index. The select list comes from _clsDBGlobs.BuildSelectColumns over
' return_columns, and the joins are fixed per method. All state is local to each call, and
' SqlDataAdapter.Fill opens a closed connection itself and leaves it as it found it.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys
    ' ********************************************************************************************************************
    '   clsDBTestQrys.vb
    '
    '   Description: Contains the current PDM specific Query methods.  All PDM database Query methods should go in this file.
    '
    ' ********************************************************************************************************************

    ' ********************************************************************************************************************************************************************
    ' The following code was added for the PD Dialog  Aug 2002
    ' ********************************************************************************************************************************************************************

    Public Function q_belmemex_test_type_by_asset_uuid(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns test types for one asset looked up by its UUID. It fills table
        ' q_belmemex_test_type_by_asset_uuid in return_dataset and returns its row count.
        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter

        ' Column 0 of each row holds a filter name and column 1 its value. Rows with an empty
        ' value are skipped. Names other than COUNT_ONLY and ASSET_UUID match no case and add
        ' nothing.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count
                    Case "COUNT_ONLY"
                        ' Only a value equal to 1 sets count_only. This method builds the same
                        ' joined SELECT either way.
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "ASSET_UUID"
                        ' The parameter name uses the row index, so skipped rows leave gaps but
                        ' never clashes: an ASSET_UUID in row 2 becomes asset.UUID = @p2 even when
                        ' rows 0 and 1 were empty.
                        where_string = where_string & "asset.UUID = @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next

        ' ref_BelmeMex_sect_test_type, ref_BelmeMex_test_type and ref_BelmeMex_as_sect_type are
        ' joined among themselves first. The second ON then links that group to
        ' ref_BelmeMex_mim_as_type through belmemex_as_type_id. All joins are inner, so an asset
        ' with no type mapping or no section test types returns no rows.
        q_string = "SELECT " & _
                           _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                   " FROM asset INNER JOIN ref_BelmeMex_mim_as_type ON asset.as_type_code = ref_BelmeMex_mim_as_type.as_type_code AND asset.as_db_id = ref_BelmeMex_mim_as_type.as_db_id AND asset.as_db_site = ref_BelmeMex_mim_as_type.as_db_site INNER JOIN ref_BelmeMex_sect_test_type  INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_sect_test_type.test_type_id =ref_BelmeMex_test_type.test_type_id   INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_sect_test_type.belmemex_as_sect_Id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id ON ref_BelmeMex_mim_as_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "
        If where_string <> "" Then
            ' Each condition was built ending in ' and ', and ClsUtil.removeLastAndORInString
            ' receives the whole string before it is placed after the where keyword. With no
            ' conditions there is no WHERE, and the whole join is returned.
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' Fill needs a DataSet, so although return_dataset is Optional, callers must pass one. If
        ' a table of this name already exists in it, Fill adds to that table.
        sqlDA.Fill(return_dataset, "q_belmemex_test_type_by_asset_uuid")

        ' The count is read from the named table, not from Fill's return value, so rows left there
        ' by earlier fills are included.
        Return return_dataset.Tables("q_belmemex_test_type_by_asset_uuid").Rows.Count

    End Function

    ''' <summary>
    ''' Returns test types for an asset chosen by asset and section-type columns, using the same
    ''' joins as the UUID lookup, and fills table q_belmemex_test_type_by_asset_id.
    ''' </summary>
    Public Function q_belmemex_test_type_by_asset_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                ' UCase and RTrim apply only to the match. A Case Else row writes its name into
                ' the SQL text exactly as given, while its value travels as a parameter.
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count
                    Case Is = "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else

                        ' Position decides the table, not the name. Rows 0 and 1 filter on asset
                        ' columns and every later row filters on ref_belmemex_as_sect_type. For
                        ' example, a section column placed in row 1 is looked up on asset.
                        If (i = 0 Or i = 1) Then
                            ' Rows named A, B and C give asset.A = @p0 and asset.B = @p1 and
                            ' ref_belmemex_as_sect_type.C = @p2 and. An empty row 0 does not shift
                            ' the rule, so row 2 still goes to the section table.
                            where_string = where_string & "asset." & sql_parameters(i, 0) & " = @p" & i & " and "
                        Else
                            where_string = where_string & "ref_belmemex_as_sect_type." & sql_parameters(i, 0) & " = @p" & i & " and "
                        End If
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))

                End Select
            End If
        Next

        q_string = "SELECT " & _
                            _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                     " FROM asset INNER JOIN ref_BelmeMex_mim_as_type ON asset.as_type_code = ref_BelmeMex_mim_as_type.as_type_code AND asset.as_db_id = ref_BelmeMex_mim_as_type.as_db_id AND asset.as_db_site = ref_BelmeMex_mim_as_type.as_db_site INNER JOIN ref_BelmeMex_sect_test_type      INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_sect_test_type.test_type_id =ref_BelmeMex_test_type.test_type_id       INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_sect_test_type.belmemex_as_sect_Id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id ON ref_BelmeMex_mim_as_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        If where_string <> "" Then
            ' The same trailing ' and ' handling as the UUID lookup applies here. Without filters,
            ' every asset that has mapped section test types is returned.
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' Fill writes to q_belmemex_test_type_by_asset_id, the name the return line reads back, so
        ' the two strings must stay equal.
        sqlDA.Fill(return_dataset, "q_belmemex_test_type_by_asset_id")


        Return return_dataset.Tables("q_belmemex_test_type_by_asset_id").Rows.Count

    End Function

    ''' <summary>
    ''' Returns test types by section type, filtering on ref_belmemex_as_sect_type columns. No asset
    ''' table is joined.
    ''' </summary>
    Public Function q_belmemex_test_type_by_asset_section(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter


        ' COUNT_ONLY is matched case-insensitively and adds no condition. Every other non-empty
        ' row becomes a filter.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count

                    Case Is = "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else
                        ' Every filter name is taken as a ref_belmemex_as_sect_type column.
                        where_string = where_string & "ref_belmemex_as_sect_type." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next

        ' The query starts from ref_belmemex_as_sect_type and uses only inner joins. Rows appear
        ' only for section types that have a section test type, a test type, a section and a tech
        ' class.
        q_string = "SELECT " & _
                            _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                     " FROM ref_belmemex_as_sect_type INNER JOIN ref_belmemex_sect_test_type ON ref_belmemex_as_sect_type.belmemex_as_sect_id = ref_belmemex_sect_test_type.belmemex_as_sect_Id INNER JOIN ref_belmemex_test_type ON ref_belmemex_sect_test_type.test_type_id =ref_belmemex_test_type.test_type_id  INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_class ON  ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        If where_string <> "" Then
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' If the DataSet already holds q_belmemex_test_type_by_asset_section, the new rows are
        ' added to it and counted with the old ones.
        sqlDA.Fill(return_dataset, "q_belmemex_test_type_by_asset_section")

        Return return_dataset.Tables("q_belmemex_test_type_by_asset_section").Rows.Count

    End Function

    ''' <summary>
    ''' Returns test types by asset type. ref_BelmeMex_asset_type is joined to section types through
    ''' belmemex_as_type_id.
    ''' </summary>
    Public Function q_belmemex_test_type_by_asset_type(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter


        ' The loop is identical to the section query. Only the table prefix of the built condition
        ' differs.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count

                    Case Is = "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else
                        ' Every filter name is taken as a ref_belmemex_asset_type column.
                        where_string = where_string & "ref_belmemex_asset_type." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next

        ' This is the same chain as the section query plus an inner join to
        ' ref_BelmeMex_asset_type, where every filter column from the loop is looked up. A section
        ' type whose belmemex_as_type_id has no asset type row drops out.
        q_string = "SELECT " & _
                             _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                      " FROM ref_BelmeMex_as_sect_type INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id =ref_BelmeMex_sect_test_type.belmemex_as_sect_Id  INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_sect_test_type.test_type_id = ref_BelmeMex_test_type.test_type_id INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_as_sect_type.belmemex_as_type_id =ref_BelmeMex_asset_type.belmemex_as_type_id  INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        If where_string <> "" Then
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' The table name given to Fill is read back on the return line, and the two must match.
        sqlDA.Fill(return_dataset, "q_belmemex_test_type_by_asset_type")

        Return return_dataset.Tables("q_belmemex_test_type_by_asset_type").Rows.Count

    End Function

    ''' <summary>
    ''' Reads FFT data rows from sp_fft_data. Lookups are left-joined, so a missing code gives nulls
    ''' rather than dropping the row. The result fills table query_fft_data.
    ''' </summary>
    Public Function query_fft_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else
                        ' Any name other than COUNT_ONLY is treated as an sp_fft_data column, so
                        ' columns of the joined tables cannot be filtered here.
                        where_string = where_string & "sp_fft_data." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next

        'Here we check to see if we are only returning a count or the actually data.
        If count_only Then
            ' count(*) without grouping yields one row. With COUNT_ONLY set, the returned row
            ' count is 1, and the number of matching rows is in that row's single column.
            q_string = "Select count(*) from sp_fft_data"
        Else
            ' eng_unit_enum and ref_unit_type hang off eng_unit_type rather than sp_fft_data.
            ' sp_stream_block, signal_proc_blk and sp_blk_num_data chain off sp_stream. Each of
            ' them reaches sp_fft_data only through the table before it.
            q_string = "SELECT " & _
                                _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                       " FROM sp_fft_data LEFT OUTER JOIN ave_synch_type ON sp_fft_data.ave_sy_db_id = ave_synch_type.ave_sy_db_id AND sp_fft_data.ave_sy_db_site = ave_synch_type.ave_sy_db_site AND sp_fft_data.ave_sy_type_code = ave_synch_type.ave_sy_type_code LEFT OUTER JOIN ave_weight_type ON sp_fft_data.ave_wt_db_id = ave_weight_type.ave_wt_db_id AND sp_fft_data.ave_wt_db_site =ave_weight_type.ave_wt_db_site AND sp_fft_data.ave_wt_type_code = ave_weight_type.ave_wt_type_code  LEFT OUTER JOIN average_type ON sp_fft_data.ave_db_id = average_type.ave_db_id AND sp_fft_data.ave_db_site = average_type.ave_db_site AND sp_fft_data.ave_type_code =average_type.ave_type_code  LEFT OUTER JOIN eng_unit_type ON sp_fft_data.eu_db_id = eng_unit_type.eu_db_id AND sp_fft_data.eu_db_site = eng_unit_type.eu_db_site AND sp_fft_data.eu_type_code = eng_unit_type.eu_type_code LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site= eng_unit_enum.eu_db_site AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code LEFT OUTER JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code LEFT OUTER JOIN post_scaling_type ON sp_fft_data.pst_sc_db_id = post_scaling_type.pst_sc_db_id AND sp_fft_data.pst_sc_db_site = post_scaling_type.pst_sc_db_site AND sp_fft_data.pst_sc_type_code =post_scaling_type.pst_sc_type_code  LEFT OUTER JOIN sp_stream ON sp_fft_data.sp_str_db_id = sp_stream.sp_str_db_id AND sp_fft_data.sp_str_db_site = sp_stream.sp_str_db_site AND sp_fft_data.sp_stream_id = sp_stream.sp_stream_id LEFT OUTER JOIN sp_stream_block ON sp_stream.sp_str_db_id = sp_stream_block.sp_str_db_id AND sp_stream.sp_str_db_site =sp_stream_block.sp_str_db_site AND sp_stream.sp_stream_id = sp_stream_block.sp_stream_id  LEFT OUTER JOIN signal_proc_blk ON sp_stream_block.sp_blk_db_id = signal_proc_blk.sp_blk_db_id AND sp_stream_block.sp_blk_db_site = signal_proc_blk.sp_blk_db_site AND sp_stream_block.sp_block_id = signal_proc_blk.sp_block_id LEFT OUTER JOIN sp_blk_num_data ON signal_proc_blk.sp_blk_db_id =sp_blk_num_data.sp_blk_db_id AND signal_proc_blk.sp_blk_db_site =sp_blk_num_data.sp_blk_db_site AND signal_proc_blk.sp_block_id = sp_blk_num_data.sp_block_id  LEFT OUTER JOIN window_type ON sp_fft_data.win_db_id =window_type.win_db_id AND sp_fft_data.win_db_site = window_type.win_db_site AND sp_fft_data.win_type_code = window_type.win_type_code"
        End If


        If where_string <> "" Then
            ' The helper is not used here. The trailing ' and ' of the last condition is closed by
            ' the status test, so rows A and B give where sp_fft_data.A = @p0 and sp_fft_data.B =
            ' @p1 and sp_fft_data.rstat_type_code = 1. The status test is added only when at least
            ' one filter is present.
            q_string = q_string & " where " & where_string & " sp_fft_data.rstat_type_code = 1"
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' In count mode the FROM has no joins, so the where text can name only sp_fft_data
        ' columns, which the loop guarantees.
        sqlDA.Fill(return_dataset, "query_fft_data")

        ' Return the count of rows returned.
        Return return_dataset.Tables("query_fft_data").Rows.Count

    End Function

    ''' <summary>
    ''' Reads measurement events with their asset, asset type, readiness, model, manufacturer, data
    ''' quality, data source, location type, calc type and segment rows. It fills table query_mevent
    ''' and returns its row count.
    ''' </summary>
    Public Function query_mevent(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim last_n_data As Boolean
        Dim n_data As Integer
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' MIN_GMT_EVENT and MAX_GMT_EVENT both filter gmt_event and include their
                        ' end points. With both set in rows 0 and 1, the text is
                        ' meas_event.gmt_event >= @p0 and meas_event.gmt_event <= @p1 and.
                        where_string = where_string & "meas_event.gmt_event >= @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "MAX_GMT_EVENT"
                        where_string = where_string & "meas_event.gmt_event <= @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "LAST_N_DATA"
                        n_data = sql_parameters(i, 1)
                        last_n_data = True
                    Case Else
                        ' Any other name becomes a meas_event column, so filters on asset or
                        ' segment columns cannot be expressed through this path.
                        where_string = where_string & "meas_event." & sql_parameters(i, 0) & "=@p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select

            End If
        Next

        'Here we check to see if we are only returning a count or the actually data.
        If count_only Then
            q_string = "Select count(*) from meas_event "


        Else
            ' asset joins on meas_event.asset_UUID, and every asset-based lookup hangs off asset.
            ' An event with no matching asset keeps its row, with nulls in all asset-derived
            ' columns. data_source matches on both asset_UUID and ds_asset_site.
            q_string = "SELECT " & _
                _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                " FROM meas_event  LEFT OUTER JOIN asset ON meas_event.asset_UUID = asset.UUID " & _
                " LEFT OUTER JOIN as_readiness_type ON asset.asr_db_id = as_readiness_type.asr_db_id AND  asset.asr_db_site = as_readiness_type.asr_db_site AND asset.asr_type_code = as_readiness_type.asr_type_code " & _
                " LEFT OUTER JOIN asset_type ON asset.as_db_id = asset_type.as_db_id AND asset.as_db_site = asset_type.as_db_site AND asset.as_type_code = asset_type.as_type_code " & _
                " LEFT OUTER JOIN model ON asset.lc_model_id = model.lc_model_id   LEFT OUTER JOIN manufacturer ON asset.lc_manu_id = manufacturer.lc_manu_id " & _
                " LEFT OUTER JOIN data_qual_type ON meas_event.dqual_type_code =data_qual_type.dqual_type_code " & _
                " LEFT OUTER JOIN data_source ON meas_event.asset_UUID = data_source.asset_UUID AND meas_event.ds_asset_site = data_source.ds_asset_site " & _
                " LEFT OUTER JOIN meas_loc_type ON meas_event.ml_db_id = meas_loc_type.ml_db_id AND meas_event.ml_db_site = meas_loc_type.ml_db_site AND meas_event.ml_type_code = meas_loc_type.ml_type_code " & _
                " LEFT OUTER JOIN mloc_calc_type ON meas_event.mc_db_id = mloc_calc_type.mc_db_id AND meas_event.mc_db_site = mloc_calc_type.mc_db_site AND meas_event.mc_type_code = mloc_calc_type.mc_type_code " & _
                " LEFT OUTER JOIN segment ON meas_event.segment_uuid = segment.segment_uuid " & _
                " LEFT JOIN segment_on_site ON meas_event.segment_uuid = segment_on_site.segment_uuid "
        End If


        If where_string <> "" Then
            ' In count mode the FROM is meas_event alone, which works because every condition from
            ' the loop names a meas_event column.
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)

            If Not count_only Then
                ' Newest events come first, but only when at least one filter is set, because the
                ' order by sits inside the where branch. Count queries skip it, since SQL Server
                ' would reject ordering a lone count(*) by gmt_event.
                q_string += " order by gmt_event desc"
            End If

        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' Fill writes to query_mevent, the same name the return line reads.
        sqlDA.Fill(return_dataset, "query_mevent")

        ' Return the count of rows returned.
        Return return_dataset.Tables("query_mevent").Rows.Count

    End Function

    ''' <summary>
    ''' Reads measurement locations with their data source, engineering unit, location, calc, axis
    ''' direction and transducer types, all left-joined, and fills table query_mloc.
    ''' </summary>
    Public Function query_mloc(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim where_string As String = ""
        Dim i As Integer

        Dim count_only As Boolean
        Dim sqlcomm As New SqlClient.SqlCommand
        Dim sqlDA As New SqlClient.SqlDataAdapter

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0))) 'Test if you are looking for only the count
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case Else
                        ' Every name except COUNT_ONLY is prefixed with meas_location, so only
                        ' that table's columns can be filtered.
                        where_string = where_string & "meas_location." & sql_parameters(i, 0) & " = @p" & i & " and "
                        sqlcomm.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next

        'Here we check to see if we are only returning a count or the actually data.
        If count_only Then
            ' As in the FFT query, count mode returns a single row, with the count in its first
            ' column.
            q_string = "Select count(*) from meas_location"
        Else
            ' Engineering units join through the int_eu_* columns of meas_location. eng_unit_enum
            ' and ref_unit_type attach to eng_unit_type, so they stay null whenever the location
            ' has no unit.
            q_string = "SELECT " & _
                                _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                       " FROM meas_location LEFT OUTER JOIN data_source_type ON meas_location.ds_db_id =  data_source_type.ds_db_id AND meas_location.ds_db_site = data_source_type.ds_db_site AND  meas_location.ds_type_code = data_source_type.ds_type_code LEFT OUTER JOIN eng_unit_type ON  meas_location.int_eu_db_id = eng_unit_type.eu_db_id AND meas_location.int_eu_db_site =  eng_unit_type.eu_db_site AND meas_location.int_eu_type_code = eng_unit_type.eu_type_code LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code LEFT OUTER JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code LEFT OUTER JOIN meas_loc_type ON  meas_location.ml_db_id = meas_loc_type.ml_db_id AND meas_location.ml_db_site = meas_loc_type.ml_db_site AND meas_location.ml_type_code = meas_loc_type.ml_type_code LEFT OUTER JOIN mloc_calc_type ON meas_location.mc_db_id = mloc_calc_type.mc_db_id AND meas_location.mc_db_site = mloc_calc_type.mc_db_site  AND meas_location.mc_type_code = mloc_calc_type.mc_type_code LEFT OUTER JOIN tr_axis_dir_type ON meas_location.ta_db_id = tr_axis_dir_type.ta_db_id AND meas_location.ta_db_site = tr_axis_dir_type.ta_db_site  AND meas_location.ta_type_code = tr_axis_dir_type.ta_type_code LEFT OUTER JOIN trans_type ON meas_location.tr_db_id = trans_type.tr_db_id AND meas_location.tr_db_site = trans_type.tr_db_site AND meas_location.tr_type_code = trans_type.tr_type_code "
        End If


        If where_string <> "" Then
            ' Filters use the helper to finish the where text. No status condition is added here,
            ' unlike the FFT query.
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(where_string)
        End If

        sqlcomm.CommandText = q_string
        sqlcomm.Connection = sql_connection

        sqlDA.SelectCommand = sqlcomm
        ' If query_mloc already exists in the DataSet, the new rows are added, and the returned
        ' count covers both.
        sqlDA.Fill(return_dataset, "query_mloc")

        ' Return the count of rows returned.
        Return return_dataset.Tables("query_mloc").Rows.Count

    End Function

End Class
End Namespace
