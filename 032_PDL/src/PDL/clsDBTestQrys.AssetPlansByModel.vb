Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    Public Function q_belmemex_aa_by_belmemex_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        sql_pred = sql_pred & " ref_belmemex_asset_type." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "aa_belmemex_global." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_belmemex_global INNER JOIN ref_BelmeMex_asset_type ON aa_belmemex_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN agent ON aa_belmemex_global.by_agent_uuid = agent.agent_uuid"
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_aa_by_belmemex_global")
        q_belmemex_aa_by_belmemex_global = return_dataset.Tables("q_belmemex_aa_by_belmemex_global").Rows.Count

    End Function

    Public Function q_belmemex_aa_by_user_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        sql_pred = sql_pred & " ref_belmemex_asset_type." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "aa_user_global." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global INNER JOIN ref_BelmeMex_asset_type ON aa_user_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN agent ON aa_user_global.by_agent_uuid = agent.agent_uuid "
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_aa_by_user_global")
        q_belmemex_aa_by_user_global = return_dataset.Tables("q_belmemex_aa_by_user_global").Rows.Count

    End Function

    Public Function q_belmemex_aa_user_by_tmp_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal user_g_aa_id_list_dataset As DataSet = Nothing, _
    Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim id_list_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        par_idx = 0
        Do While par_idx <= UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case Else
                        sql_pred = sql_pred & "aa_user_global." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
            par_idx = par_idx + 1
        Loop

        'build and execute sql command
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global INNER JOIN ref_BelmeMex_asset_type ON aa_user_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN agent ON aa_user_global.by_agent_uuid = agent.agent_uuid "
        'build sql id list predicate if an id list is sent in
        If (user_g_aa_id_list_dataset IsNot Nothing) Then
            id_list_pred = "("
            For par_idx = 0 To user_g_aa_id_list_dataset.Tables(0).Rows.Count - 1
                id_list_pred = id_list_pred & "(aa_user_global.user_g_aa_id =@id" & par_idx & ") or "
                sql_command.Parameters.AddWithValue("@id" & par_idx, user_g_aa_id_list_dataset.Tables(0).Rows(par_idx)("user_g_aa_id"))
            Next
            If user_g_aa_id_list_dataset.Tables(0).Rows.Count = 0 Then
                id_list_pred = "(1 = 2)"
            Else
                id_list_pred = clsUtil.removeLastAndORInString(id_list_pred) + ")"
            End If
            sql_pred = sql_pred & id_list_pred & " and "
        End If
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred) & " order by tmp_name asc"
        Else
            sql_str = sql_str & " order by tmp_name asc"
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_aa_user_by_tmp_id")
        q_belmemex_aa_user_by_tmp_id = return_dataset.Tables("q_belmemex_aa_user_by_tmp_id").Rows.Count

    End Function

    ''' <summary>
    ''' What the Edit Template window (005 FormEditTempWarningSettings) reads beside the templates of
    ''' q_belmemex_aa_user_by_tmp_id: the sections of each template's asset type (section_by_asset_id),
    ''' their warning points (q_belmemex_aa_mlocs_grp_by_asset_type, grp_columns its level-2 columns)
    ''' and each template's limits, the rows of its data_value with their points' base types
    ''' (q_belmemex_aa_mlocs_by_user_global; calc_type is the limit's calc_type_id).
    ''' </summary>
    Public Sub q_belmemex_aa_user_tmp_details(ByVal sql_connection As SqlConnection, ByVal grp_columns(,) As Object, ByVal return_dataset As DataSet)
        Dim limits As DataTable = return_dataset.Tables.Add("q_belmemex_aa_mlocs_by_user_global")
        For Each column_name As String In {"user_g_aa_id", "belmemex_as_sect_id", "belmemex_mloc_id", "belmemex_mloc_base_type_id", "severity_rank_id", "calc_type", "value"}
            limits.Columns.Add(column_name)
        Next
        Dim base_types_by_type As New Dictionary(Of String, DataTable)
        For Each template As DataRow In return_dataset.Tables("q_belmemex_aa_user_by_tmp_id").Rows
            Dim type_id As String = template("belmemex_as_type_id").ToString
            If Not base_types_by_type.ContainsKey(type_id) Then
                Dim sections_command As New SqlCommand("SELECT DISTINCT ref_BelmeMex_as_sect_type.belmemex_as_sect_id, ref_BelmeMex_section.belmemex_as_sect_name FROM ref_BelmeMex_as_sect_type " &
                    "INNER JOIN ref_BelmeMex_section ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " &
                    "WHERE ref_BelmeMex_as_sect_type.belmemex_as_type_id = @type order by ref_BelmeMex_as_sect_type.belmemex_as_sect_id", sql_connection)
                sections_command.Parameters.AddWithValue("@type", type_id)
                Dim sections_adapter As New SqlDataAdapter(sections_command)
                sections_adapter.Fill(return_dataset, "section_by_asset_id")
                Dim grp_params(,) As Object = {{"as_db_site", template("as_db_site").ToString}, {"as_db_id", template("as_db_id").ToString}, {"as_type_code", template("as_type_code").ToString}}
                q_belmemex_aa_mlocs_grp_by_asset_type(sql_connection, grp_params, grp_columns, return_dataset)
                Dim base_types As New DataTable
                Dim base_command As New SqlCommand("SELECT ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id, ref_BelmeMex_aa_meas_loc.belmemex_mloc_id, ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id FROM ref_BelmeMex_aa_meas_loc " &
                    "INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_aa_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id " &
                    "INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_aa_meas_loc.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id " &
                    "WHERE ref_BelmeMex_as_sect_type.belmemex_as_type_id = @type", sql_connection)
                base_command.Parameters.AddWithValue("@type", type_id)
                Dim base_adapter As New SqlDataAdapter(base_command)
                base_adapter.Fill(base_types)
                base_types_by_type.Add(type_id, base_types)
            End If

            Dim data_value As Byte() = TryCast(template("data_value"), Byte())
            If data_value Is Nothing Then Continue For
            Dim inner As New DataSet
            inner.ReadXml(New System.IO.MemoryStream(data_value))
            If inner.Tables.Count = 0 Then Continue For

            For Each limit As DataRow In inner.Tables(0).Rows
                Dim sect_id As String = limit("belmemex_as_sect_id").ToString
                Dim mloc_id As String = limit("belmemex_mloc_id").ToString
                Dim base_type_id As Object = DBNull.Value
                For Each base_type As DataRow In base_types_by_type(type_id).Rows
                    If base_type(0).ToString = sect_id AndAlso base_type(1).ToString = mloc_id Then base_type_id = base_type(2)
                Next
                limits.Rows.Add(template("user_g_aa_id"), sect_id, mloc_id, base_type_id, limit("severity_rank_id"), limit("calc_type_id"), limit("value"))
            Next
        Next
    End Sub

    Public Function q_belmemex_aa_user_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "MODEL_DB_SITE", "MODEL_DB_ID", "MODEL_ID"
                        sql_pred = sql_pred & " model." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "aa_user_global." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global " & _
               " INNER JOIN ref_BelmeMex_asset_type ON aa_user_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id " & _
               " INNER JOIN agent ON aa_user_global.by_agent_uuid = agent.agent_uuid " & _
               " INNER JOIN model ON aa_user_global.user_g_aa_id = model.lc_aa_tmp_id " & _
               " left join segment_on_site on model.segment_UUID= segment_on_site.segment_UUID "
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_aa_user_by_model")
        q_belmemex_aa_user_by_model = return_dataset.Tables("q_belmemex_aa_user_by_model").Rows.Count

    End Function

    Public Function q_belmemex_ts_user_global_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "MODEL_DB_SITE", "MODEL_DB_ID", "MODEL_ID"
                        sql_pred = sql_pred & " model." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "ts_user_global." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_user_global INNER JOIN model ON ts_user_global.user_g_ts_id = model.lc_ts_tmp_id "
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_ts_user_global_by_model")
        q_belmemex_ts_user_global_by_model = return_dataset.Tables("q_belmemex_ts_user_global_by_model").Rows.Count

    End Function

    Public Function q_belmemex_ts_user_global_num_data_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "MODEL_DB_SITE", "MODEL_DB_ID", "MODEL_ID"
                        sql_pred = sql_pred & " model." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "ts_user_global_num_data." & sql_parameters(par_idx, 0) & " = @p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_user_global_num_data " & _
                "INNER JOIN model ON ts_user_global_num_data.user_g_ts_id = model.lc_ts_tmp_id " & _
                "INNER JOIN ts_asset_num_data ON ts_user_global_num_data.ts_id = ts_asset_num_data.ts_id " & _
                "INNER JOIN ref_BelmeMex_ts_setup ON ts_asset_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id " & _
                "INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id " & _
                "INNER JOIN asset ON ts_asset_num_data.asset_UUID = asset.UUID " & _
                "INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_ts_setup.test_type_id =" & _
                           "ref_BelmeMex_test_type.test_type_id " & _
                 " INNER JOIN eng_unit_type ON ref_BelmeMex_ts_setup.eu_db_site =" & _
                           "eng_unit_type.eu_db_site AND ref_BelmeMex_ts_setup.eu_db_id = " & _
                            "eng_unit_type.eu_db_id AND ref_BelmeMex_ts_setup.eu_type_code = " & _
                            "eng_unit_type.eu_type_code " & _
                " INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = " & _
                          "ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = " & _
                          "ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = " & _
                          "ref_BelmeMex_asset_type.as_type_code " & _
                "INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id = " & _
                          "ref_BelmeMex_as_sect_type.belmemex_as_type_id AND ref_BelmeMex_asset_type.belmemex_as_type_id = " & _
                          "ref_BelmeMex_as_sect_type.belmemex_as_type_id " & _
                 "INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_test_type.test_type_id = " & _
                           "ref_BelmeMex_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = " & _
                           "ref_BelmeMex_sect_test_type.belmemex_as_sect_id " & _
                 "INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id " & _
                 "INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id"

        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_ts_user_global_num_data_by_model")
        q_belmemex_ts_user_global_num_data_by_model = return_dataset.Tables("q_belmemex_ts_user_global_num_data_by_model").Rows.Count

    End Function

    Public Function q_belmemex_ts_user_test_location_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, _
    ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'Executes query against database and returns rows in associated .rows collection.
        'Returns the number of rows in the resulting return dataset.
        Dim sql_str As String
        Dim sql_pred As String = ""
        Dim par_idx As Integer
        Dim start_row As Integer
        Dim get_count_only As Boolean
        Dim get_struct_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter

        'build sql predicate
        For par_idx = 0 To UBound(sql_parameters)
            If sql_parameters(par_idx, 1) <> "" Then
                Select Case UCase((RTrim(sql_parameters(par_idx, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(par_idx, 1) = 1 Then
                            get_struct_only = True
                        End If
                    Case "MODEL_DB_SITE", "MODEL_DB_ID", "MODEL_ID"
                        sql_pred = sql_pred & " model." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                    Case Else
                        sql_pred = sql_pred & "ts_user_test_location." & sql_parameters(par_idx, 0) & "=@p" & par_idx & " and "
                        sql_command.Parameters.AddWithValue("@p" & par_idx, Convert.ToString(sql_parameters(par_idx, 1)))
                End Select
            End If
        Next

        'build and execute sql command
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_user_test_location INNER JOIN model ON ts_user_test_location.user_g_ts_id = model.lc_ts_tmp_id "
        If get_struct_only Then
            sql_str = sql_str & " where 1 = 2"
        ElseIf sql_pred <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(sql_pred)
        End If


        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, 0, start_row, "q_belmemex_ts_user_test_location_by_model")
        q_belmemex_ts_user_test_location_by_model = return_dataset.Tables("q_belmemex_ts_user_test_location_by_model").Rows.Count

    End Function

End Class
End Namespace
