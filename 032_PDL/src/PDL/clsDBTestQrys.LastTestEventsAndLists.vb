Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    Function q_belmemex_test_event_last_updated(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count of BelmeMex_test_event table and returns rows if count_only flag is not set to TRUE.
        ' q_belmemex_test_event_last_updated = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim count_only As Boolean
        Dim max_records As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_counter, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_counter, 1) = 1 Then count_only = True
                    Case "GMT_LAST_UPDATED", "MIN_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_last_updated >= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case "MAX_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_last_updated <= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case Else
                        parameter_list = parameter_list & "BelmeMex_test_event." & sql_parameters(parameter_counter, 0) & " = @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                End Select
            End If
        Next parameter_counter
        If count_only Then
            query_str = "Select count(*) from BelmeMex_test_event "
        Else
            query_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_test_event INNER JOIN ref_belmemex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id LEFT OUTER JOIN BelmeMex_test_loc_items ON BelmeMex_test_event.test_loc_item_id = BelmeMex_test_loc_items.Test_Loc_Item_ID LEFT OUTER JOIN ref_BelmeMex_test_loc_type ON BelmeMex_test_loc_items.Test_Loc_Type_ID = ref_BelmeMex_test_loc_type.test_loc_type_id "
        End If
        If parameter_list <> "" Then query_str = query_str & " where " & ClsUtil.removeLastAndORInString(parameter_list)
        If Not count_only Then query_str = query_str & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, max_records, "q_belmemex_test_event_last_updated")
        q_belmemex_test_event_last_updated = return_dataset.Tables("q_belmemex_test_event_last_updated").Rows.Count

    End Function

    Function q_belmemex_last_test_event(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal asset_list_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Fills the most recent test event of each listed asset into return_dataset.
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim count_only As Boolean
        Dim is_baseline As Boolean
        Dim max_records As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim asset_list As String
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_counter, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_counter, 1) = 1 Then count_only = True
                    Case "ISBASELINE"
                        If sql_parameters(parameter_counter, 1) = 1 Then is_baseline = True
                    Case "TEST_TYPE_ID"
                        parameter_list = parameter_list & "BelmeMex_test_event." & sql_parameters(parameter_counter, 0) & " = @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                End Select
            End If
        Next parameter_counter
        asset_list = "("
        For parameter_counter = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
            asset_list = asset_list & " (belmemex_test_event.asset_UUID = @a" & parameter_counter & ") or "
            sql_command.Parameters.AddWithValue("@a" & parameter_counter, asset_list_dataset.Tables(0).Rows(parameter_counter)("asset_UUID").ToString)
        Next
        asset_list = ClsUtil.removeLastAndORInString(asset_list) & ")"
        If is_baseline Then
            asset_list = asset_list & " and baseline = 1"
        End If
        If parameter_list <> "" Then parameter_list = ClsUtil.removeLastAndORInString(parameter_list) & " and "
        query_str = "SELECT BelmeMex_test_event.test_type_id,BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID, MAX(BelmeMex_test_event.gmt_event) AS gmt_event, BelmeMex_test_event.belmemex_as_sect_id, ref_BelmeMex_as_sect_type.belmemex_as_type_id, ref_BelmeMex_section.belmemex_as_sect_name, asset.as_db_site, asset.as_db_id, asset.as_type_code, asset.lc_aa_tmp_id, asset.lc_aa_local_as, health_level_type.lc_color_code, health_level_type.belmemex_health_name FROM BelmeMex_test_event INNER JOIN ref_BelmeMex_as_sect_type ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id INNER JOIN asset ON BelmeMex_test_event.asset_UUID = asset.UUID INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code WHERE " & parameter_list & asset_list & " GROUP BY BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID, BelmeMex_test_event.belmemex_as_sect_id, ref_BelmeMex_section.belmemex_as_sect_name, BelmeMex_test_event.test_type_id,  asset.as_db_site, asset.as_db_id, asset.as_type_code, asset.lc_aa_tmp_id, asset.lc_aa_local_as, health_level_type.lc_color_code, health_level_type.belmemex_health_name, ref_BelmeMex_as_sect_type.belmemex_as_type_id"
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, max_records, "q_belmemex_last_test_event")

    End Function

    Function q_belmemex_last_test_scalar_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal asset_list_dataset As DataSet = Nothing, Optional ByVal belmemex_mloc_type_id_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count of most recent test scalar data values.
        ' q_belmemex_last_test_scalar_data = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim asset_uuid_list As String
        Dim mloc_mtype_list As String
        mloc_mtype_list = ""
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_counter, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_counter, 1) = 1 Then count_only = True
                    Case "MIN_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_event >= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case "MAX_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_event <= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case Else
                        parameter_list = parameter_list & "BelmeMex_test_event." & sql_parameters(parameter_counter, 0) & "=@p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                End Select
            End If
        Next parameter_counter
        If belmemex_mloc_type_id_dataset.Tables(0).Rows.Count > 0 Then
            mloc_mtype_list = "ref_belmemex_meas_loc.belmemex_mloc_type_id IN ("
            For parameter_counter = 0 To belmemex_mloc_type_id_dataset.Tables(0).Rows.Count - 1
                mloc_mtype_list &= "@m" & parameter_counter & ", "
                sql_command.Parameters.AddWithValue("@m" & parameter_counter, belmemex_mloc_type_id_dataset.Tables(0).Rows(parameter_counter)("belmemex_mloc_type_id"))
            Next
            mloc_mtype_list = ClsUtil.removeLastComma(mloc_mtype_list) & ")"
        End If
        asset_uuid_list = "("

        For parameter_counter = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
            asset_uuid_list = asset_uuid_list & "(belmemex_test_event.asset_UUID = @a" & parameter_counter & "  and belmemex_test_event.gmt_event = @g" & parameter_counter
            sql_command.Parameters.AddWithValue("@a" & parameter_counter, asset_list_dataset.Tables(0).Rows(parameter_counter)("asset_UUID").ToString)
            sql_command.Parameters.AddWithValue("@g" & parameter_counter, RTrim(asset_list_dataset.Tables(0).Rows(parameter_counter)("gmt_event")))
            If belmemex_mloc_type_id_dataset.Tables(0).Rows.Count > 0 Then
                asset_uuid_list = asset_uuid_list & " and " & mloc_mtype_list & ") or "
            Else
                asset_uuid_list = asset_uuid_list & ") or "
            End If
        Next
        asset_uuid_list = ClsUtil.removeLastAndORInString(asset_uuid_list) & ")"
        If count_only Then
            query_str = "Select count(*) "
        Else
            query_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' The count runs over the same joins, which the filters name.
        query_str = query_str & " FROM ref_BelmeMex_meas_loc INNER JOIN ref_BelmeMex_test_mloc ON ref_BelmeMex_meas_loc.belmemex_mloc_id =ref_BelmeMex_test_mloc.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id  INNER JOIN meas_location ON ref_BelmeMex_meas_loc.ml_db_site = meas_location.ml_db_site AND ref_BelmeMex_meas_loc.ml_db_id = meas_location.ml_db_id AND      ref_BelmeMex_meas_loc.ml_type_code = meas_location.ml_type_code AND ref_BelmeMex_meas_loc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id INNER JOIN mevent_num_data ON meas_location.meas_loc_site = mevent_num_data.meas_loc_site AND meas_location.UUID = mevent_num_data.meas_loc_UUID INNER JOIN BelmeMex_test_event ON mevent_num_data.gmt_event =BelmeMex_test_event.gmt_event AND ref_BelmeMex_test_mloc.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND  meas_location.asset_UUID = BelmeMex_test_event.asset_UUID INNER JOIN eng_unit_type ON mevent_num_data.eu_db_site = eng_unit_type.eu_db_site AND mevent_num_data.eu_db_id= eng_unit_type.eu_db_id AND mevent_num_data.eu_type_code = eng_unit_type.eu_type_code  INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id INNER JOIN asset ON meas_location.asset_UUID = asset.UUID AND BelmeMex_test_event.asset_UUID = asset.UUID"
        If parameter_list <> "" Then
            query_str = query_str & " where " & ClsUtil.removeLastAndORInString(parameter_list) & " and ref_belmemex_test_mloc.mim_tech_id = 8 "
            If Not count_only Then query_str = query_str & " and " & asset_uuid_list & " ORDER BY BelmeMex_test_event.asset_UUID, BelmeMex_test_event.asset_org_site, BelmeMex_test_event.gmt_event DESC, ref_BelmeMex_meas_loc.belmemex_ml_name"
        End If
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_last_test_scalar_data")
        q_belmemex_last_test_scalar_data = return_dataset.Tables("q_belmemex_last_test_scalar_data").Rows.Count

    End Function

    Function q_belmemex_last_test_event_num_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal asset_list_dataset As DataSet = Nothing, Optional ByVal mloc_type_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count of most recent test scalar data values.
        ' q_belmemex_last_test_event_num_data = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim asset_uuid_list As String
        Dim mloc_mtype_list As String

        mloc_mtype_list = ""
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_counter, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_counter, 1) = 1 Then count_only = True
                    Case "MIN_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_event >= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case "MAX_GMT_EVENT"
                        parameter_list = parameter_list & "BelmeMex_test_event.gmt_event <= @p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                    Case Else
                        parameter_list = parameter_list & "BelmeMex_test_event." & sql_parameters(parameter_counter, 0) & "=@p" & parameter_counter & " and "
                        sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
                End Select
            End If
        Next parameter_counter

        If mloc_type_dataset.Tables(0).Rows.Count > 0 Then
            mloc_mtype_list = "ref_belmemex_meas_loc.belmemex_mloc_type_id IN ("
            For parameter_counter = 0 To mloc_type_dataset.Tables(0).Rows.Count - 1
                mloc_mtype_list = mloc_mtype_list & "@m" & parameter_counter & ", "
                sql_command.Parameters.AddWithValue("@m" & parameter_counter, mloc_type_dataset.Tables(0).Rows(parameter_counter)("belmemex_mloc_type_id"))
            Next
            mloc_mtype_list = ClsUtil.removeLastComma(mloc_mtype_list) & ")"
        End If
        asset_uuid_list = "("

        For parameter_counter = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
            asset_uuid_list = asset_uuid_list & "(belmemex_test_event.asset_UUID = @a" & parameter_counter & " and belmemex_test_event.gmt_event = @g" & parameter_counter
            sql_command.Parameters.AddWithValue("@a" & parameter_counter, asset_list_dataset.Tables(0).Rows(parameter_counter)("asset_UUID").ToString)
            sql_command.Parameters.AddWithValue("@g" & parameter_counter, RTrim(asset_list_dataset.Tables(0).Rows(parameter_counter)("gmt_event")))
            If mloc_type_dataset.Tables(0).Rows.Count > 0 Then
                asset_uuid_list = asset_uuid_list & " and " & mloc_mtype_list & ") or "
            Else
                asset_uuid_list = asset_uuid_list & ") or "
            End If
        Next
        asset_uuid_list = ClsUtil.removeLastAndORInString(asset_uuid_list) & ")"

        query_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_meas_loc INNER JOIN meas_location ON ref_BelmeMex_meas_loc.ml_db_site = meas_location.ml_db_site AND ref_BelmeMex_meas_loc.ml_db_id = meas_location.ml_db_id AND ref_BelmeMex_meas_loc.ml_type_code = meas_location.ml_type_code AND ref_BelmeMex_meas_loc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id INNER JOIN BelmeMex_test_event ON meas_location.asset_UUID = BelmeMex_test_event.asset_UUID INNER JOIN asset ON meas_location.asset_UUID = asset.UUID AND BelmeMex_test_event.asset_UUID = asset.UUID INNER JOIN BelmeMex_test_event_num_data ON BelmeMex_test_event.test_type_id = BelmeMex_test_event_num_data.test_type_id AND BelmeMex_test_event.asset_UUID = BelmeMex_test_event_num_data.asset_UUID AND      BelmeMex_test_event.belmemex_as_sect_id = BelmeMex_test_event_num_data.belmemex_as_sect_id AND BelmeMex_test_event.gmt_event = BelmeMex_test_event_num_data.gmt_event AND      meas_location.lc_belmemex_mloc_id = BelmeMex_test_event_num_data.belmemex_mloc_id AND meas_location.lc_belmemex_as_sect_id= BelmeMex_test_event_num_data.belmemex_as_sect_id AND      ref_BelmeMex_meas_loc.belmemex_mloc_id = BelmeMex_test_event_num_data.belmemex_mloc_id AND ref_BelmeMex_meas_loc.belmemex_as_sect_id = BelmeMex_test_event_num_data.belmemex_as_sect_id INNER JOIN ref_BelmeMex_test_event_num_prop ON ref_BelmeMex_meas_loc.belmemex_mloc_id = ref_BelmeMex_test_event_num_prop.belmemex_mloc_id AND      BelmeMex_test_event_num_data.test_type_id = ref_BelmeMex_test_event_num_prop.test_type_id AND BelmeMex_test_event_num_data.belmemex_mloc_id = ref_BelmeMex_test_event_num_prop.belmemex_mloc_id AND      BelmeMex_test_event_num_data.belmemex_as_sect_id = ref_BelmeMex_test_event_num_prop.belmemex_as_sect_id INNER JOIN eng_unit_type ON BelmeMex_test_event_num_data.eu_db_site = eng_unit_type.eu_db_site AND BelmeMex_test_event_num_data.eu_db_id= eng_unit_type.eu_db_id AND      BelmeMex_test_event_num_data.eu_type_code = eng_unit_type.eu_type_code"
        If parameter_list <> "" Then
            parameter_list = ClsUtil.removeLastAndORInString(parameter_list)
            If Not count_only Then
                query_str = query_str & " where " & parameter_list & " and " & asset_uuid_list & " ORDER BY BelmeMex_test_event.asset_UUID, BelmeMex_test_event.asset_org_site, BelmeMex_test_event.gmt_event DESC, ref_BelmeMex_meas_loc.belmemex_ml_name"
            Else
                query_str = "Select count(*) from BelmeMex_test_event where " & parameter_list
            End If
        End If
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_last_test_event_num_data")
        q_belmemex_last_test_event_num_data = return_dataset.Tables("q_belmemex_last_test_event_num_data").Rows.Count

    End Function
    Function q_belmemex_test_description_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count all belmemex_test_desc and returns rows if count_only is not set to TRUE.
        ' q_belmemex_test_description_list = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                parameter_list = parameter_list & "ref_belmemex_test_desc." & sql_parameters(parameter_counter, 0) & " = @p" & parameter_counter & " and "
                sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
            End If
        Next parameter_counter
        query_str = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_test_desc "
        If parameter_list <> "" Then query_str = query_str & "where " & ClsUtil.removeLastAndORInString(parameter_list)
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_test_description_list")
        q_belmemex_test_description_list = return_dataset.Tables("q_belmemex_test_description_list").Rows.Count

    End Function

    Function q_belmemex_mloc_base_type_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count all mloc type by belmemex_mloc_type_id parent and returns rows if count_only is not set to TRUE.
        ' q_belmemex_mloc_base_type_list = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim select_cols As String
        Dim parameter_counter As Integer
        Dim count_only As Boolean
        Dim max_records As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                If UCase(RTrim(sql_parameters(parameter_counter, 0))) = "COUNT_ONLY" Then
                    If sql_parameters(parameter_counter, 1) = 1 Then
                        count_only = True
                    End If
                End If
            End If
        Next parameter_counter
        If count_only Then
            select_cols = "count (*) "
        Else
            select_cols = "DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        query_str = "SELECT  " & select_cols & " from ref_belmemex_mloc_base_type "
        If Not count_only Then
            query_str = query_str & " order by  belmemex_mloc_type_name"
        End If
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        Dim dataset_name As String = "q_belmemex_mloc_base_type_list"
        sql_adapter.Fill(return_dataset, 0, max_records, dataset_name)
        q_belmemex_mloc_base_type_list = return_dataset.Tables(dataset_name).Rows.Count

    End Function
    Function q_belmemex_ts_setup_by_as_type(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the count of ts_setup by asset type and returns its rows.
        ' q_belmemex_ts_setup_by_as_type = total_count
        Dim query_str As String
        Dim parameter_list As String = ""
        Dim parameter_counter As Integer
        Dim max_records As Integer
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        For parameter_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_counter, 1) <> "" Then
                parameter_list = parameter_list & "ref_BelmeMex_asset_type." & sql_parameters(parameter_counter, 0) & "=@p" & parameter_counter & " and "
                sql_command.Parameters.AddWithValue("@p" & parameter_counter, sql_parameters(parameter_counter, 1))
            End If
        Next parameter_counter

        query_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_ts_setup INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_ts_setup.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_as_sect_type.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id "
        If parameter_list <> "" Then query_str = query_str & " where " & ClsUtil.removeLastAndORInString(parameter_list) & " order by ref_BelmeMex_ts_setup.ordering_seq"
        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, max_records, "q_belmemex_ts_setup_by_as_type")
        q_belmemex_ts_setup_by_as_type = return_dataset.Tables("q_belmemex_ts_setup_by_as_type").Rows.Count

    End Function

End Class
End Namespace
