Imports System.Data.SqlClient
Imports ConnectionModule
Imports System.Data.DataTableExtensions
Imports System.Data.DataTable
Imports System.Data.DataColumn
Imports System.Data.DataRow

Namespace PDL
Partial Public Class clsDBTestQrys

    Private Shared Function AddInListParameters(ByVal sql_command As SqlCommand, ByVal prefix As String, ByVal values() As String) As String
        Dim names(values.Length - 1) As String
        For j As Integer = 0 To values.Length - 1
            names(j) = prefix & "_" & j
            sql_command.Parameters.AddWithValue(names(j), values(j).Trim().Trim("'"c))
        Next
        Return String.Join(",", names)
    End Function


    Public Function q_belmemex_ref_belmemex_sect_test_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, _
                                              ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned

        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)

        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}

        Dim return_value As Integer
        Dim command_text As String = ""
        Dim sql_command_filter As String = ""
        Dim count_records_only As Boolean
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        count_records_only = False
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If

                    Case "SEC_ID_LIST"
                        Dim str_array() = sql_parameters(i, 1).ToString().Split(New Char() {";"c})
                        sql_command_filter = sql_command_filter & " ref_BelmeMex_sect_test_type.meas_loc_UUID in ( "
                        sql_command_filter = sql_command_filter & AddInListParameters(sql_command, "@p" & i, str_array)
                        sql_command_filter = sql_command_filter & ") and "

                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "ref_BelmeMex_sect_test_type." & sql_parameters(i, 0) & " = @p" & i & " and "
                End Select
            End If
        Next
        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        If (count_records_only) Then
            command_text = "Select count(*) from ref_BelmeMex_sect_test_type  "
        Else
            command_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_sect_test_type "
        End If

        If sql_command_filter <> "" Then
            command_text = command_text & " where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If

        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, return_value, "q_belmemex_ref_belmemex_sect_test_type")


        Return return_dataset.Tables("q_belmemex_ref_belmemex_sect_test_type").Rows.Count
    End Function

    Public Function q_belmemex_test_loc_items_by_test_location_filters(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, _
                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned

        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)

        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}

        Dim command_text As String
        Dim sql_command_filter As String = ""
        Dim count_records_only As Boolean
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        count_records_only = False
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If

                    Case "BELMEMEX_AS_TYPE_ID", "TEST_LOC_ID", "BELMEMEX_AS_SECT_ID", "HAS_DRIVE", "BELMEMEX_TECH_CLASS_ID", "EXCITE_TYPE"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_location." & sql_parameters(i, 0) & " = @p" & i & " and "

                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_loc_items." & sql_parameters(i, 0) & " = @p" & i & " and "

                End Select
            End If
        Next
        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        If (count_records_only) Then
            command_text = "Select count(*) "
        Else
            command_text = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        command_text = command_text & " from BelmeMex_test_loc_items left join BelmeMex_test_location on BelmeMex_test_loc_items.Test_Loc_ID=BelmeMex_test_location.Test_Loc_ID left join ref_BelmeMex_test_loc_type on ref_BelmeMex_test_loc_type.test_loc_type_id = BelmeMex_test_loc_items.Test_Loc_Type_ID  "
        If sql_command_filter <> "" Then
            command_text = command_text & " where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If
        If (Not count_records_only) Then
            command_text = command_text & " order by BelmeMex_test_location.test_loc_id, BelmeMex_test_loc_items.ordering_seq asc  "
        End If

        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_test_loc_items")


        Return return_dataset.Tables("q_belmemex_test_loc_items").Rows.Count
    End Function

    Public Function q_belmemex_test_loc_items_update_reference(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object,
                                   ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim return_value As Integer
        Dim command_text As String = ""
        Dim sql_command_filter As String = ""
        Dim count_records_only As Boolean
        Dim i As Integer
        Dim select_clause As String = ""
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim update_first_filter As Boolean = False

        count_records_only = False
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If

                    Case "NO_EMPTY_ENTRIES"
                        If sql_parameters(i, 1) = 1 Then
                            sql_command_filter = sql_command_filter & " (old_test_loc_item_id is not null and old_test_loc_item_id <>'') and "
                        End If

                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_location." & sql_parameters(i, 0) & " = @p" & i & " and "
                End Select
            End If
        Next

        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        If (count_records_only) Then
            select_clause = " count(*) "
        Else
            select_clause = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        command_text = "SELECT " & select_clause & " FROM BelmeMex_test_loc_items " &
        "left join BelmeMex_test_location on BelmeMex_test_location.test_loc_id = BelmeMex_test_loc_items.Test_Loc_ID "

        If sql_command_filter <> "" Then
            command_text = command_text & " where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If

        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, return_value, "q_belmemex_test_loc_items_update_reference")

        Return return_dataset.Tables("q_belmemex_test_loc_items_update_reference").Rows.Count()
    End Function

    Public Function q_belmemex_test_event_plot_points(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object,
                                             ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned
        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)
        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}

        Dim return_value As Integer
        Dim command_text As String = ""
        Dim sql_command_filter As String = ""
        Dim count_records_only As Boolean
        Dim i As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        count_records_only = False
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If
                    Case "BELMEMEX_MLOC_TYPE_ID_LIST"
                        Dim mloc_type_ids() As String = sql_parameters(i, 1).ToString().Split(New Char() {","c})
                        sql_command_filter = sql_command_filter & " ref_BelmeMex_meas_loc.belmemex_mloc_type_id in ( " & AddInListParameters(sql_command, "@p" & i, mloc_type_ids) & ") and "

                    Case "MIN_GMT_EVENT"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event.gmt_event >= @p" & i & " and "
                    Case "MAX_GMT_EVENT"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event.gmt_event <= @p" & i & " and "
                    Case "SCHED_SURV_TEST_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            sql_command_filter = sql_command_filter & "(BelmeMex_test_event.eam_test_queue_type = '1' or BelmeMex_test_event.eam_test_queue_type = '2') and "
                        End If


                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event." & sql_parameters(i, 0) & " = @p" & i & " and "

                End Select
            End If
        Next

        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        ' A count counts the rows of this select (see below).
        command_text =
           "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") &
            " FROM asset " &
               "INNER JOIN meas_location ON asset.UUID = " &
            "meas_location.asset_UUID INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id AND " &
            "meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id " &
            "INNER JOIN ref_BelmeMex_test_mloc ON meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " &
            "AND meas_location.lc_belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id " &
                   "AND meas_location.lc_belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id " &
            " INNER JOIN BelmeMex_test_event ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id AND BelmeMex_test_event.test_type_id = ref_BelmeMex_test_mloc.test_type_id " &
                   "AND ref_BelmeMex_test_mloc.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND meas_location.asset_UUID = BelmeMex_test_event.asset_UUID " &
            "INNER JOIN mevent_num_data ON meas_location.UUID = mevent_num_data.meas_loc_UUID AND BelmeMex_test_event.gmt_event = mevent_num_data.gmt_event "
        If sql_command_filter <> "" Then
            command_text = command_text & " where " & sql_command_filter & " ref_belmemex_test_mloc.mim_tech_id = 8 "
        Else
            command_text = command_text & " where ref_belmemex_test_mloc.mim_tech_id = 8 "
        End If
        If (Not count_records_only) Then
            command_text = command_text & " ORDER BY BelmeMex_test_event.gmt_event ASC"
        Else
            command_text = "Select count(*) FROM (" & command_text & ") counted_plot_points"
        End If

        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, return_value, "q_belmemex_test_event_plot_points")


        Return return_dataset.Tables("q_belmemex_test_event_plot_points").Rows.Count
    End Function

    Public Function q_belmemex_test_event_baselines(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, _
                                 ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned

        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)

        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}

        Dim return_value As Integer
        Dim command_text As String = ""
        Dim sql_command_filter As String = ""
        Dim count_records_only As Boolean
        Dim i As Integer
        Dim select_clause As String = ""
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        count_records_only = False
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If

                    Case "MIN_GMT_EVENT"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event.gmt_event >= @p" & i & " and "
                    Case "MAX_GMT_EVENT"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event.gmt_event <= @p" & i & " and "
                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "BelmeMex_test_event." & sql_parameters(i, 0) & " = @p" & i & " and "

                End Select
            End If
        Next

        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        select_clause = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If (Not count_records_only) Then
            command_text = "select " & select_clause & " from ("
        Else
            command_text = "select count(*) from ("
        End If

        command_text = command_text & "SELECT " & select_clause & ",ROW_NUMBER() OVER (PARTITION BY test_type_id ORDER BY gmt_event desc) AS RowNumber FROM BelmeMex_test_event "
        If sql_command_filter <> "" Then
            command_text = command_text & " where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If
        command_text = command_text & ") as BelmeMex_test_event where BelmeMex_test_event.RowNumber=1"



        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, return_value, "q_belmemex_test_event_baselines")


        Return return_dataset.Tables("q_belmemex_test_event_baselines").Rows.Count
    End Function

    Public Function q_belmemex_test_event_via_lc_test_status(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, _
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned

        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)

        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}


        Dim command_text As String
        Dim sql_command_filter As String = ""
        Dim i As Integer

        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                    Case "SEGMENT_SITE"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "segment_on_site.site_code=@p" & i & " and "
                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "belmemex_test_event." & sql_parameters(i, 0) & "=@p" & i & " and "

                End Select
            End If
        Next

        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)

        command_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from belmemex_test_event" _
                                & " left join asset on asset.uuid=belmemex_test_event.asset_uuid" _
                                   & " INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code " _
          & " left JOIN ref_BelmeMex_test_type ON ref_BelmeMex_test_type.test_type_id = belmemex_test_event.test_type_id" _
          & " left join asset_on_segment on asset_on_segment.asset_UUID= asset.UUID left join segment_on_site" _
          & " on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

        If sql_command_filter <> "" Then
            command_text = command_text & "where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If
        command_text = command_text & " ORDER BY belmemex_test_event.gmt_event DESC, asset.user_tag_ident"

        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_test_event_via_lc_test_status")


        Return return_dataset.Tables("q_belmemex_test_event_via_lc_test_status").Rows.Count
    End Function

    Public Function q_belmemex_channel_tech_summary_by_asset_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, _
                                              Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' returns the count of records returned

        ' sql_parameters is a two dimensional array of field parameters and values
        '   EX.  region_id=3 being passed in would mean the compound array would have
        '   region_id as a "field_parameter" in the sql_parameters(i,0) and 3 as the value sql_parameters(i,1)

        ' return_columns is a two dimensional array of columns and alias names to be returned
        '    the first column in each array is the name of the select parameter
        '    the second column is what the name is to be changed to (no change is an empty string)
        '    In the example below region_descr will be returned unchanged and 
        '    region_id will be returned as "the_region_id":
        '    Example {{"region_descr", ""}, {"region_id", "the_region_id"}}

        Dim command_text As String
        Dim sql_command_filter As String = ""
        Dim i As Integer
        Dim count_records_only As Boolean
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_records_only = True
                        End If
                    Case "SHOW_ALL_TESTS"
                        If sql_parameters(i, 1) = 0 Then
                            sql_command_filter = sql_command_filter & "ref_BelmeMex_channel_sect_test_type.display = '1' and "
                        End If

                    Case "BELMEMEX_AS_SECT_ID", "BELMEMEX_TECH_CLASS_ID"
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "ref_BelmeMex_channel_sect_test_type." & sql_parameters(i, 0) & " = @p" & i & " and "
                    Case Else
                        sql_command.Parameters.AddWithValue("@p" & i, CStr(sql_parameters(i, 1)))
                        sql_command_filter = sql_command_filter & "ref_belmemex_asset_type." & sql_parameters(i, 0) & " = @p" & i & " and "

                End Select
            End If
        Next
        'FIRST build the command test, THEN add the return columns(this is to get the correct order of the parameters)
        If (count_records_only) Then
            command_text = "SELECT count(*) "
        Else
            command_text = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        command_text = command_text & " FROM ref_BelmeMex_as_sect_type " & _
        "left JOIN ref_BelmeMex_channel_sect_test_type ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_channel_sect_test_type.belmemex_as_sect_id " & _
        "INNER JOIN ref_BelmeMex_test_type ON " & _
        "ref_BelmeMex_channel_sect_test_type.test_type_id = ref_BelmeMex_test_type.test_type_id INNER JOIN " & _
        "ref_BelmeMex_asset_type ON ref_BelmeMex_as_sect_type.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN " & _
        "ref_BelmeMex_tech_type ON ref_BelmeMex_channel_sect_test_type.belmemex_tech_type_id = ref_BelmeMex_tech_type.belmemex_tech_type_id INNER JOIN " & _
        "ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN " & _
        "ref_BelmeMex_tech_class ON ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        If sql_command_filter <> "" Then
            command_text = command_text & " where " & ClsUtil.removeLastAndORInString(sql_command_filter)
        End If

        If (Not count_records_only) Then
            command_text = command_text & " ORDER BY  ref_BelmeMex_channel_sect_test_type.section_ordering_seq, ref_BelmeMex_channel_sect_test_type.test_ordering_seq"
        End If
        sql_command.CommandText = command_text
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_channel_tech_summary_by_asset_type")


        Return return_dataset.Tables("q_belmemex_channel_tech_summary_by_asset_type").Rows.Count
    End Function

End Class
End Namespace
