Imports System.Data.OleDb
Imports System.Data.SqlClient
Namespace PDL
Partial Public Class clsDBEACQrys

    ''' <summary>
    ''' The name is trimmed, any closing bracket is doubled, and the result is wrapped in brackets,
    ''' so the name is always read as one identifier. For example, " a]b " becomes [a]]b].
    ''' </summary>
    Private Shared Function FormatQueryColumnName(ByVal column_name As Object) As String
        Return "[" & Replace(Trim(CStr(column_name)), "]", "]]") & "]"
    End Function

    '================================================

    Function q_belmemex_ref_belmemex_eam_filter_values(ByVal sql_connection As SqlClient.SqlConnection,
                                           ByVal sql_parameters(,) As Object,
                                           ByVal return_columns(,) As Object,
                                           Optional ByVal return_dataset As DataSet = Nothing) _
                                           As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_where_clause_built As Boolean
        Dim is_count_only As Boolean
        Dim is_structure_only As Boolean = False
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        ' sql_parameters is a two-dimensional array of rows read from index 0 to its upper bound.
        ' Column 0 holds the name and column 1 the value. Only COUNT_ONLY and STRUCTURE_ONLY are
        ' read in this method, so other names do not change the query.
        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound
            If sql_parameters(x, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                End Select
            End If
        Next x

        If is_count_only = True Then
            ss = "Select count(*) "
        Else
            ss = "Select " &
             _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ss &= " from ref_belmemex_eam_filter "


        'when the structure is needed we do not need a where clause
        If is_structure_only = True Then
            ' 1 = 2 is never true, so no rows come back, but Fill still creates the table with the
            ' selected columns. Structure-only takes precedence over any filters.
            ss &= " where 1 = 2"
        ElseIf where_clause <> "" Then
            ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If is_count_only = True Then
            ' The count path uses neither return_columns nor return_dataset.
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            ' Fill throws ArgumentNullException when return_dataset is Nothing, so a dataset must
            ' be passed unless COUNT_ONLY is set. Fill opens a closed connection and closes it
            ' again afterwards. If the dataset already holds a table of this name, the rows are
            ' added to it, and the count returned includes the earlier rows.
            sql_data_adapter.Fill(return_dataset, "q_belmemex_ref_belmemex_eam_filter_values")
            Return return_dataset.Tables("q_belmemex_ref_belmemex_eam_filter_values").Rows.Count
        End If


    End Function

    Function q_belmemex_eac_agent(ByVal sql_connection As SqlClient.SqlConnection,
    ByVal sql_parameters(,) As Object,
    ByVal return_columns(,) As Object,
    Optional ByVal return_dataset As DataSet = Nothing) _
    As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_where_clause_built As Boolean
        Dim is_count_only As Boolean
        Dim is_structure_only As Boolean = False
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        ' format of sql parameters is
        ' (name of column to qry on, value to qry on)
        ' for now we will use for the where_search_block.
        ' this qry will only support 'and' logic in the where block
        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) in this array index?
            If sql_parameters(x, 1) <> "" Then

                ' Names are matched without regard to case, and trailing spaces are ignored.
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        ' The flag is set only when the value equals 1. The text "1" also matches
                        ' because the late-bound comparison is numeric, and a non-numeric text
                        ' value throws InvalidCastException.
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                    Case Else ' will build logic building the where clause
                        ' Single quotes in the value are doubled inside a quoted literal, so it's
                        ' becomes 'it''s'. Every value is compared as a string literal. Each
                        ' condition ends with " and ", and the where step passes the whole string
                        ' to ClsUtil.removeLastAndORInString.
                        where_clause = where_clause & "eac_agent." & FormatQueryColumnName(sql_parameters(x, 0)) & " = '" &
                         Replace(sql_parameters(x, 1), "'", "''") & "' and "
                End Select
            End If

        Next x

        If is_count_only = True Then
            ss = "Select count(*) "
        Else
            ss = "Select " &
             _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ss &= " from eac_agent "


        'when the structure is needed we do not need a where clause
        If is_structure_only = True Then
            ' 1 = 2 is never true, so only the column structure is returned. Structure-only takes
            ' precedence over any filters.
            ss &= " where 1 = 2"
        ElseIf where_clause <> "" Then
            ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If is_count_only = True Then
            ' The count path uses neither return_columns nor return_dataset.
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            ' return the selected data instead of the record count
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            ' A dataset must be passed unless COUNT_ONLY is set. Rows land in a table named after
            ' this method, and an existing table of that name keeps its earlier rows in the count.
            sql_data_adapter.Fill(return_dataset, "q_belmemex_eac_agent")
            Return return_dataset.Tables("q_belmemex_eac_agent").Rows.Count
        End If


    End Function    '	q_belmemex_eac_agent End

    Function q_belmemex_eac_ip_whitelist(ByVal sql_connection As SqlClient.SqlConnection,
     ByVal sql_parameters(,) As Object,
     ByVal return_columns(,) As Object,
     Optional ByVal return_dataset As DataSet = Nothing) _
     As Integer

        Dim results As Integer
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter =
         New SqlClient.SqlDataAdapter
        Dim ss As String
        Dim where_clause As String = ""
        Dim x As Integer
        Dim y As Integer
        Dim is_count_only As Boolean = False
        Dim is_structure_only As Boolean = False
        ' format of sql parameters is
        ' (name of column to qry on, value to qry on)
        ' for now we will use for the where_search_block.
        ' this qry will only support 'and' logic in the where block
        Dim u_bound As Integer = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) 
            ' in this array index?
            If sql_parameters(x, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                    Case Else ' will build logic building the where clause
                        ' Quotes in the value are doubled and the column name is bracketed. Every
                        ' condition is joined with and, and the trailing " and " goes to
                        ' ClsUtil.removeLastAndORInString.
                        where_clause = where_clause &
                                            "eac_ip_whitelist." & FormatQueryColumnName(sql_parameters(x, 0)) & " = '" &
                                            Replace(sql_parameters(x, 1), "'", "''") & "' and "

                End Select
            End If

        Next x
        If is_count_only = True Then
            ss = "SELECT count(*) "
        Else
            ss = "SELECT " &
             _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ss &= " from eac_ip_whitelist "


        ' when the structure is needed we do not need a where clause
        If is_structure_only = True Then
            ' 1=2 is never true, so only the column structure is returned. Structure-only takes
            ' precedence over any filters.
            ss &= " where 1=2 "
        Else
            If where_clause <> "" Then
                ss &= " where " &
                 ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        If is_count_only = True Then
            results = _clsDBGlobs.GetCountOnly(sql_connection, ss, True, y)
            Return (results)
        Else
            ' return the selected data instead of the record count
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            sql_data_adapter.Fill(return_dataset,
                "q_belmemex_eac_ip_whitelist")
            Return return_dataset.Tables("q_belmemex_eac_ip_whitelist").Rows.Count
        End If

    End Function

    Function q_belmemex_time_series_upload_queue(ByVal sql_connection As SqlClient.SqlConnection,
    ByVal sql_parameters(,) As Object,
    ByVal return_columns(,) As Object,
    Optional ByVal return_dataset As DataSet = Nothing) _
    As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim get_top_result As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_where_clause_built As Boolean
        Dim is_count_only As Boolean
        Dim is_structure_only As Boolean = False
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        ' format of sql parameters is
        ' (name of column to qry on, value to qry on)
        ' for now we will use for the where_search_block.
        ' this qry will only support 'and' logic in the where block
        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) in this array index?
            If sql_parameters(x, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                    ' Only the value 1 adds TOP 1, and TOP is used only in data mode. The count
                    ' query ignores it.
                    Case "GET_TOP_RESULT"
                        If sql_parameters(x, 1) = 1 Then
                            get_top_result = " top 1 "
                        End If
                    Case Else ' will build logic building the where clause
                        ' Quotes in the value are doubled and the column name is bracketed. Every
                        ' condition is joined with and.
                        where_clause = where_clause & "time_series_upload_queue." & FormatQueryColumnName(sql_parameters(x, 0)) & " = " &
                         "'" & Replace(sql_parameters(x, 1), "'", "''") & "' and "
                End Select
            End If

        Next x

        If is_count_only = True Then
            ss = "Select count(*) "
        Else
            ss = "Select " & get_top_result & " " &
             _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ss &= " from time_series_upload_queue "


        'when the structure is needed we do not need a where clause
        If is_structure_only = True Then
            ' 1 = 2 is never true, so only the column structure is returned. The ORDER BY added
            ' below still applies, which does not affect an empty result.
            ss &= " where 1 = 2"
        ElseIf where_clause <> "" Then
            ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If is_count_only = True Then
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            ' return the selected data instead of the record count
            ' sorting is very imp here - especially when working with time series upload to EDGE process
            ss = ss & " ORDER BY gmt_event ASC"
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            sql_data_adapter.Fill(return_dataset, "q_belmemex_time_series_upload_queue")
            Return return_dataset.Tables("q_belmemex_time_series_upload_queue").Rows.Count
        End If


    End Function

    Function q_time_series_faultzone_alerts_upload_queue(ByVal sql_connection As SqlClient.SqlConnection,
    ByVal sql_parameters(,) As Object,
    ByVal return_columns(,) As Object,
    Optional ByVal return_dataset As DataSet = Nothing) _
    As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim get_top_result As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_where_clause_built As Boolean
        Dim is_count_only As Boolean
        Dim is_structure_only As Boolean = False
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        ' format of sql parameters is
        ' (name of column to qry on, value to qry on)
        ' for now we will use for the where_search_block.
        ' this qry will only support 'and' logic in the where block
        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) in this array index?
            If sql_parameters(x, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                    ' Only the value 1 adds TOP 1, and TOP is used only in data mode. The count
                    ' query ignores it.
                    Case "GET_TOP_RESULT"
                        If sql_parameters(x, 1) = 1 Then
                            get_top_result = " top 1 "
                        End If
                    Case "GMT_EVENT"
                        ' GMT_EVENT is parsed into a Date before it is used, so a value that
                        ' cannot be parsed throws FormatException here.
                        Dim converted_gmt_event As Date = Convert.ToDateTime(sql_parameters(x, 1).ToString)
                        where_clause = where_clause & "time_series_faultzone_alerts_upload_queue.gmt_event = '" &
                                       converted_gmt_event.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "' and "
                    Case Else ' will build logic building the where clause
                        where_clause = where_clause & "time_series_faultzone_alerts_upload_queue." & FormatQueryColumnName(sql_parameters(x, 0)) & " = " &
                                       "'" & Replace(sql_parameters(x, 1), "'", "''") & "' and "

                End Select
            End If

        Next x

        If is_count_only = True Then
            ss = "Select count(*) "
        Else
            ss = "Select " & get_top_result & " " &
             _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ss &= " from time_series_faultzone_alerts_upload_queue "


        'when the structure is needed we do not need a where clause
        If is_structure_only = True Then
            ' 1=2 is never true, so only the column structure is returned. Structure-only takes
            ' precedence over any filters.
            ss &= " where 1=2 "
        ElseIf where_clause <> "" Then
            ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If is_count_only = True Then
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            ' return the selected data instead of the record count
            ' sorting is very imp here - especially when working with time series upload to EDGE process
            ss = ss & " ORDER BY gmt_event ASC"
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            sql_data_adapter.Fill(return_dataset, "q_time_series_faultzone_alerts_upload_queue")
            Return return_dataset.Tables("q_time_series_faultzone_alerts_upload_queue").Rows.Count
        End If


    End Function

    ''' <summary>
    ''' Gets all the Physical Types that make up the supported SCM types needed when creating/editing an SCM
    ''' For example if Power Supply is chosen for Slot Type then Internal Power Supply, External Power Supply and AC Adapter will be grabbed
    ''' as those are all the possible physical types that can make up a power supply type
    ''' </summary>
    ''' <param name="sql_connection"></param>
    ''' <param name="sql_parameters"></param>
    ''' <param name="return_columns"></param>
    ''' <param name="return_dataset"></param>
    ''' <returns></returns>
    Function q_belmemex_ref_scm_physical_type(ByVal sql_connection As SqlClient.SqlConnection,
    ByVal sql_parameters(,) As Object,
    ByVal return_columns(,) As Object,
    Optional ByVal return_dataset As DataSet = Nothing) _
    As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_where_clause_built As Boolean
        Dim is_count_only As Boolean
        Dim is_structure_only As Boolean = False
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) in this array index?
            If sql_parameters(x, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_structure_only = True
                        End If
                    Case Else ' will build logic building the where clause
                        where_clause = where_clause & "ref_scm_physical_type." & FormatQueryColumnName(sql_parameters(x, 0)) & " = " &
                         "'" & Replace(sql_parameters(x, 1), "'", "''") & "' and "
                End Select
            End If

        Next x

        ' Structure-only builds the whole statement here. It selects every column and ignores both
        ' return_columns and the filters, while the other methods keep the requested columns.
        If is_structure_only Then
            ss = "select *  from ref_scm_physical_type where 1=2"
        Else
            If is_count_only = True Then
                ss = "Select count(*) "
            Else
                ss = "Select " &
                 _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            ' The filters are applied only in this branch. The structure-only statement above
            ' never carries them.
            ss &= " from ref_scm_physical_type "


            'when the structure is needed we do not need a where clause
            If where_clause <> "" Then
                ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If


        If is_count_only = True Then
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            ' return the selected data instead of the record count
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            sql_data_adapter.Fill(return_dataset, "q_belmemex_ref_scm_physical_type")
            Return return_dataset.Tables("q_belmemex_ref_scm_physical_type").Rows.Count
        End If


    End Function

    Function q_belmemex_channel_default_measurement_locations(ByVal sql_connection As SqlClient.SqlConnection,
  ByVal sql_parameters(,) As Object,
  ByVal return_columns(,) As Object,
  Optional ByVal return_dataset As DataSet = Nothing) _
  As Integer

        Dim ss As String
        Dim where_clause As String = ""
        Dim u_bound As Integer
        Dim x As Integer
        Dim is_count_only As Boolean
        Dim sql_command As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sql_data_adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim parameter_name As String

        ' format of sql parameters is
        ' (name of column to qry on, value to qry on)
        ' for now we will use for the where_search_block.
        ' this qry will only support 'and' logic in the where block
        u_bound = UBound(sql_parameters, 1)
        For x = 0 To u_bound

            ' is there a where_clause value (sql_parameters(x, 1)) in this array index?
            If sql_parameters(x, 1) <> "" Then

                ' There is no STRUCTURE_ONLY case here, so that name falls to Case Else and
                ' becomes a column filter like any other name.
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then
                            is_count_only = True
                        End If
                    ' APPLICATION_TYPE filters the application type table, which is the left side
                    ' of the joins. Every other name is taken as a column of
                    ' ref_BelmeMex_channel_default_measurement_locations.
                    Case "APPLICATION_TYPE"
                        where_clause = where_clause & "ref_belmemex_channel_application_type.application_type ='" &
                         Replace(sql_parameters(x, 1), "'", "''") & "' and "
                    Case Else ' will build logic building the where clause
                        where_clause = where_clause & "ref_BelmeMex_channel_default_measurement_locations." & FormatQueryColumnName(sql_parameters(x, 0)) & " ='" &
                        Replace(sql_parameters(x, 1), "'", "''") & "' and "

                End Select
            End If

        Next x

        If is_count_only = True Then
            ss = "Select count(*) "
        Else
            ' DISTINCT drops the duplicate rows the left joins can produce when several rows share
            ' a slot_setup_type.
            ss = "Select distinct " &
              _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Every join is a left join from the application type table, so each application type is
        ' kept even when no measurement location, slot type or engineering unit matches.
        ss &= " from ref_belmemex_channel_application_type " &
            "left join ref_BelmeMex_channel_default_measurement_locations on ref_BelmeMex_channel_default_measurement_locations.slot_setup_type=ref_belmemex_channel_application_type.slot_setup_type " &
            "left join ref_slot_type on ref_slot_type.slot_setup_type=ref_belmemex_channel_application_type.slot_setup_type " &
            "left join ref_BelmeMex_meas_loc on ref_BelmeMex_channel_default_measurement_locations.ml_db_site = ref_BelmeMex_meas_loc.ml_db_site and " &
            "          ref_BelmeMex_channel_default_measurement_locations.ml_db_id= ref_BelmeMex_meas_loc.ml_db_id and " &
            "          ref_BelmeMex_channel_default_measurement_locations.ml_type_code= ref_BelmeMex_meas_loc.ml_type_code " &
            "left join eng_unit_type on ref_BelmeMex_meas_loc.eu_db_site= eng_unit_type.eu_db_site and ref_BelmeMex_meas_loc.eu_db_id=eng_unit_type.eu_db_id and " &
            "          ref_BelmeMex_meas_loc.eu_type_code=eng_unit_type.eu_type_code "
        ' An = comparison is never true against NULL. Any filter on a left-joined table therefore
        ' also drops application types that have no matching row there.
        If where_clause <> "" Then
            ss &= " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If

        If is_count_only = True Then
            Return (_clsDBGlobs.GetCountOnly(sql_connection, ss, False, 0))
        Else
            ' With SELECT DISTINCT, SQL Server requires every ORDER BY item to appear in the
            ' select list, so return_columns must include
            ' ref_belmemex_channel_application_type.application_type here. The order is added only
            ' after the count branch has returned, because count(*) cannot be ordered by a
            ' non-aggregated column.
            ss &= " order by ref_belmemex_channel_application_type.application_type "

            ' return the selected data instead of the record count
            sql_command.CommandText = ss
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command
            sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_default_measurement_locations")
            Return return_dataset.Tables("q_belmemex_channel_default_measurement_locations").Rows.Count
        End If

    End Function



End Class
End Namespace
