Namespace PDL
Partial Public Class clsDBTestQrys

    '*******************************************************************************
    'Name: q_belmemex_motor_search_error
    'Inputs:
    '       As SqlClient.SqlConnection, 
    '       As Object(,), 
    '       As Object(,), 
    '       Optional As DataSet = Nothing, 
    '       Optional As DataSet = Nothing, 
    '       Optional As DataSet = Nothing, 
    '       Optional As DataSet = Nothing, 
    '       Optional As DataSet = Nothing, - Gets parameters for test result intervals
    '       Optional As DataSet = Nothing - Gets parameters for any numeric data intervals
    'Returns: As Integer - The number of matching rows
    'Description: This function queries the database for all motors matching the given type.
    'Revisions: 
    '* CHG0036080 2020-09-29 return drive_rstat_type_code for search all drive pass/fail
    '* CHG0036145 2020-10-09 Error in Health Level query
    '* 2015.08.12 - Created
    '*******************************************************************************
    Public Function q_belmemex_motor_search_error(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal asset_list_dataset As DataSet = Nothing, Optional ByVal np_num_dataset As DataSet = Nothing, Optional ByVal np_chr_dataset As DataSet = Nothing, Optional ByVal num_data_dataset As DataSet = Nothing, Optional ByVal health_level_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim i, j As Integer
        Dim l, m, n As Integer
        Dim match_all As Boolean
        Dim use_date_range As Boolean
        Dim num_chr_qry = ""
        Dim param_qry = " "
        Dim dt_range = ""
        Dim param_op = " or "
        Dim rtn_qry, count_qry As String
        Dim sql_cmd As SqlClient.SqlCommand
        Dim return_data_set As DataSet
        Dim gmt_offset As Integer
        Dim upper_date_limit As Integer
        Dim lower_date_limit As Integer
        Dim count_only As Boolean
        Dim belmemex_as_type As Boolean
        Dim search_all As Boolean
        Dim health_level_id As Integer
        Dim health_level_filter As String
        Dim last_n_data As Integer

        'Values entered for the search are passed to the query as parameters
        Dim sql_params As New List(Of SqlClient.SqlParameter)
        Dim add_param As Func(Of Object, String) = Function(value As Object)
                                                       Dim param_name = "@p" & sql_params.Count
                                                       sql_params.Add(New SqlClient.SqlParameter(param_name, Convert.ToString(value)))
                                                       Return param_name
                                                   End Function

        l = UBound(sql_parameters, 1)
        i = 0
        Do While i <= l
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only = True
                    Case "SEARCH_ALL"
                        If sql_parameters(i, 1) = 1 Then
                            search_all = True
                        Else
                            search_all = False
                        End If
                    Case "TEST_TYPE_ID"
                        belmemex_as_type = True
                        health_level_id = CType(sql_parameters(i, 1), Integer)
                    Case "SITE_CODE"
                        param_qry &= " and asset_org_site=" & add_param(sql_parameters(i, 1)) & " "
                    Case "MATCH_ALL"
                        If sql_parameters(i, 1) = "0" Then
                            match_all = False
                        Else
                            match_all = True
                        End If
                    Case "GMT_EVENT"
                        use_date_range = True
                        dt_range = CType(sql_parameters(i, 1), String)
                    Case "DATESEARCHTYPE"
                        gmt_offset = CType(sql_parameters(i, 1), Integer)
                    Case "BELMEMEX_AS_TYPE_ID"
                        param_qry &= " and belmemex_as_type_id=" & add_param(sql_parameters(i, 1)) & " "
                    Case "LAST_N_DATA"
                        last_n_data = CType(sql_parameters(i, 1), Integer)
                End Select
            End If
            i += 1
        Loop

        'Update the overall param string to include all set params

        rtn_qry = "select  " & _
               "asset_org_site, " & _
                "asset_UUID," & _
                "belmemex_as_type_id,lc_criticality,lc_health_level_id," & _
                "anc_db_site, anc_db_id, [3] as 'frame_number',[61] as 'kilowatts',[96] as 'horsepower',[98] as 'voltage',[115] as 'amps',[16] as 'speed', " & _
                "lc_manu_id, serial_number, model_number," & _
                "drive_manufacturer,drive_serial,drive_asset_identification, drive_voltage, drive_gmt_last_updated, drive_rstat_type_code " & _
                "from ( " & _
                    "select " & _
                        "segment_on_site.site_code as asset_org_site, " & _
                        "asset.UUID as asset_UUID,ref_BelmeMex_asset_type.belmemex_as_type_id,asset.lc_criticality,asset.lc_health_level_id," & _
                        "an_db_site as anc_db_site, an_db_id as anc_db_id ,an_type_code as anc_type_code, " & _
                        "convert(nvarchar(508),data_value) as 'data_value'," & _
                        "lc_manu_id, serial_number, model_number, " & _
                        "drive_on_asset.manufacturer as drive_manufacturer,drive_on_asset.model as drive_model,drive_on_asset.serial as drive_serial,drive_on_asset.asset_identification as drive_asset_identification, drive_on_asset.stator_voltage as drive_voltage, drive_on_asset.gmt_last_updated as drive_gmt_last_updated, drive_on_asset.rstat_type_code as drive_rstat_type_code " & _
                        "from " & _
                            "asset_num_data " & _
                                "left join asset on asset_num_data.asset_UUID = asset.UUID " & _
                                "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " & _
                                "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " & _
                                "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " & _
                                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
                    "UNION ( " & _
                        "select " & _
                            "segment_on_site.site_code as asset_org_site, " & _
                            "asset.UUID as asset_UUID,ref_BelmeMex_asset_type.belmemex_as_type_id,asset.lc_criticality,asset.lc_health_level_id," & _
                            "ac_db_site as anc_db_site, ac_db_id as anc_db_id ,ac_type_code as anc_type_code, " & _
                            "data_value," & _
                            "lc_manu_id, serial_number, model_number, " & _
                            "drive_on_asset.manufacturer as drive_manufacturer,drive_on_asset.model as drive_model,drive_on_asset.serial as drive_serial,drive_on_asset.asset_identification as drive_asset_identification, drive_on_asset.stator_voltage as drive_voltage, drive_on_asset.gmt_last_updated as drive_gmt_last_updated, drive_on_asset.rstat_type_code as drive_rstat_type_code " & _
                        " from asset_chr_data " & _
                            "left join asset on asset_chr_data.asset_UUID = asset.UUID " & _
                            "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " & _
                            "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " & _
                            "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " & _
                            "left join segment_on_site on segment_on_site.segment_uuid = asset_on_segment.segment_uuid " & _
                " )) as A " & _
                "PIVOT ( max(data_value) for anc_type_code in ([61],[96],[98],[115],[16],[3],[123]) ) as p " & _
                "where  "


        'In order to see which motors have readings we must attach the appropriate asset_uuids to our measurement locations.
        'This requires attaching the BELMEMEX Measurement Location to the actual measurement location via the test event: BelmeMex_test_event -> meas_event -> meas_location -> BelmeMex_meas_loc

        'Dynamically build list of params for main query from passed params to q_belmemex_motor_search()
        If Not asset_list_dataset Is Nothing Then
            For i = 0 To asset_list_dataset.Tables(0).Rows.Count - 1    'For each item in the list...
                param_qry += " and "
                Select Case UCase(RTrim(asset_list_dataset.Tables(0).Rows(i).Item(0)))

                    Case "LC_CRITICALITY"
                        param_qry &= " ( " & asset_list_dataset.Tables(0).Rows(i).Item(0) & " " & CompareOperator(asset_list_dataset.Tables(0).Rows(i).Item(2)) & " " & add_param(asset_list_dataset.Tables(0).Rows(i).Item(1)) & " and lc_criticality is not null and lc_criticality < 'zzzzz') "
                    Case "DRIVE_RSTAT_TYPE_CODE"
                        param_qry += " (drive_rstat_type_code is not null) "
                    Case Else

                        param_qry &= ColumnName(asset_list_dataset.Tables(0).Rows(i).Item(0)) & "=" & add_param(asset_list_dataset.Tables(0).Rows(i).Item(1)) & " "

                End Select

            Next
        End If
        'CHG0036145
        If Not health_level_dataset Is Nothing Then
            If health_level_dataset.Tables(0).Rows.Count > 0 Then
                param_qry += " and " & _clsDBGlobs.BuildParamList("HealthLevel", health_level_dataset, 0, False, False, False)
            End If
        End If

        If Not np_num_dataset Is Nothing Then
            For i = 0 To np_num_dataset.Tables(0).Rows.Count - 1    'For each item in the list...

                param_qry += " and "

                Dim np_op = CompareOperator(np_num_dataset.Tables(0).Rows(i).Item(2))

                'IE searching by specific specification
                Select Case np_num_dataset.Tables(0).Rows(i).Item(0).ToString

                    Case "9"
                        param_qry &= " convert(float,[98]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case "13" 'Stall Torque - don't remove without discussion
                        param_qry &= " convert(float,[123]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case "34" '1/3/22 stall torque 3- added Phase 3 criticality for motor inspection
                        param_qry &= " convert(float,[16]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case "10"
                        param_qry &= " convert(float,[115]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case "8"
                        param_qry &= " convert(float,[96]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case "7"
                        param_qry &= " convert(float,[61]) " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case Else
                        param_qry &= " (num_or_chr ='N' and belmemex_as_nc_type_id =" & add_param(np_num_dataset.Tables(0).Rows(i).Item(0)) & " and " & "data_value " & np_op & " " & add_param(np_num_dataset.Tables(0).Rows(i).Item(1)) & ") "
                End Select
            Next

        End If
        If Not np_chr_dataset Is Nothing Then

            For i = 0 To np_chr_dataset.Tables(0).Rows.Count - 1    'For each item in the list...
                param_qry += " and "

                'IE searching by specific specification
                Select Case np_chr_dataset.Tables(0).Rows(i).Item(0).ToString
                    Case "1"
                        param_qry &= " [3] " & CompareOperator(np_chr_dataset.Tables(0).Rows(i).Item(2)) & " " & add_param(np_chr_dataset.Tables(0).Rows(i).Item(1)) & " "
                    Case Else
                        param_qry &= " (num_or_chr ='C' and belmemex_as_nc_type_id =" & add_param(np_chr_dataset.Tables(0).Rows(i).Item(0)) & " and " & "data_value " & CompareOperator(np_chr_dataset.Tables(0).Rows(i).Item(2)) & " " & add_param(np_chr_dataset.Tables(0).Rows(i).Item(1)) & ") "
                End Select

            Next

        End If

        'Get rid of any prefacing "and"
        If param_qry.Trim.StartsWith("and") Then
            Dim i2check = param_qry.ToLower.IndexOf("and")
            Try
                param_qry = param_qry.Remove(i2check, 4)
            Catch ex As Exception
            End Try
        End If

        If param_qry.Trim = "" Then param_qry = " 1=1 "
        rtn_qry += param_qry

        If Not num_data_dataset Is Nothing Or belmemex_as_type = True Or use_date_range = True And gmt_offset > 0 Then
            'Alter this query to allow for inclusion of date range
            'There is, however no guarantee that the ranges are both coexistent or mutually exclusive, so build both dynamically
            Dim nd_date_qry_str As String = ""

            Select Case health_level_id
                Case 1, 9 'Note that there is an implied subquery that says tests are always done passing
                    nd_date_qry_str = " where (lc_status=0 or lc_status is null) "
                Case Else
                    nd_date_qry_str = " where lc_status='0' "
            End Select

            If match_all = True Then param_op = " and "

            num_chr_qry = "select distinct PIV.asset_org_site, PIV.asset_UUID  from (Select segment_on_site.site_code as asset_org_site, BelmeMex_test_event.asset_UUID , BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event, data_value," & _
                "mevent_num_data.lc_status as lc_status,ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id " & _
        "FROM BelmeMex_test_event " & _
        "INNER JOIN meas_event ON BelmeMex_test_event.gmt_event = meas_event.gmt_event " & _
            "left join mevent_num_data " & _
                "ON meas_event.meas_loc_UUID = mevent_num_data.meas_loc_UUID and meas_event.gmt_event=mevent_num_data.gmt_event " & _
            "left join asset_on_segment on asset_on_segment.asset_UUID = BelmeMex_test_event.asset_UUID " & _
            "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        "INNER JOIN meas_location ON BelmeMex_test_event.asset_UUID = meas_location.asset_UUID " & _
            "AND meas_event.meas_loc_UUID = meas_location.UUID " & _
        "INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id " & _
            "AND meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id " & _
        "INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id) as Z " & _
        "PIVOT ( max (data_value) for belmemex_mloc_type_id in ([81],[79],[149],[150],[78],[147],[148],[86],[157],[158],[80],[151],[152],[85],[153],[154],[87],[155],[156],[82],[19],[16],[121],[122],[18],[125],[126],[17],[123],[124],[59],[27],[15],[4],[3],[56],[24],[30],[129],[130])) as PIV " & _
        "join ( " & rtn_qry & ") as asset_merge on asset_merge.asset_UUID=PIV.asset_UUID "

            If health_level_id > 0 Then
                nd_date_qry_str += " and test_type_id='" & health_level_id & "' "
            End If

            If use_date_range = True Then
                If gmt_offset = 1 Then

                    Dim temp_filter As String = param_qry.Replace("asset_org_site", "asset.asset_org_site").Replace("asset_UUID", "asset.UUID")
                    If temp_filter.Trim.StartsWith("and") = False Then temp_filter = " and " & temp_filter
                    Dim dt_param = add_param(dt_range)
                    num_chr_qry += "UNION ( select segment_on_site.site_code as asset_org_site , asset.UUID as asset_UUID " & _
                        "from asset " & _
                            "left join ref_BelmeMex_asset_type on asset.as_type_code = ref_BelmeMex_asset_type.as_type_code and asset.as_db_site = ref_BelmeMex_asset_type.as_db_site and " & _
                                "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id  " & _
                            "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " & _
                            "left join segment_on_site on segment_on_site.segment_uuid = asset_on_segment.segment_uuid " & _
                        "where asset.UUID not in    " & _
                                "(select BelmeMex_test_event.asset_UUID    " & _
                                "from BelmeMex_test_event    " & _
                                    "left join asset on asset.UUID = BelmeMex_test_event.asset_UUID    " & _
                                    "left join ref_BelmeMex_asset_type on asset.as_type_code = ref_BelmeMex_asset_type.as_type_code and asset.as_db_site = ref_BelmeMex_asset_type.as_db_site and " & _
                                "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id    " & _
                                    "where gmt_event > (" & dt_param & ") " & temp_filter & "   " & _
                                ") " & temp_filter & ") "

                ElseIf gmt_offset = 2 Then
                    'Latest and earliest

                    nd_date_qry_str += " and (gmt_event > " & add_param(dt_range) & ") "

                End If
            End If

            If num_data_dataset Is Nothing = False Then

                nd_date_qry_str += " and ("

                For j = 0 To num_data_dataset.Tables(0).Rows.Count - 1    'For each item in the list...

                    Dim nd_op = CompareOperator(num_data_dataset.Tables(0).Rows(j).Item(2))
                    Dim nd_value = add_param(num_data_dataset.Tables(0).Rows(j).Item(1))

                    Select Case num_data_dataset.Tables(0).Rows(j).Item(0).ToString

                        Case "79" 'Advisory Levels
                            nd_date_qry_str += " ([79] " & nd_op & " " & nd_value & " or " & _
                                                                "[149] " & nd_op & " " & nd_value & " or " & _
                                                                "[150] " & nd_op & " " & nd_value & ") "

                        Case "78" 'Safety Levels
                            nd_date_qry_str += " ([78] " & nd_op & " " & nd_value & " or " & _
                                                                "[147] " & nd_op & " " & nd_value & " or " & _
                                                                "[148] " & nd_op & " " & nd_value & ") "


                        Case "86" 'Advisory Levels
                            nd_date_qry_str += " ([86] " & nd_op & " " & nd_value & " or " & _
                                                                "[157] " & nd_op & " " & nd_value & " or " & _
                                                                "[158] " & nd_op & " " & nd_value & ") "


                        Case "80" 'Advisory Levels
                            nd_date_qry_str += " ([80] " & nd_op & " " & nd_value & " or " & _
                                                                "[151] " & nd_op & " " & nd_value & " or " & _
                                                                "[152] " & nd_op & " " & nd_value & ") "

                        Case "85" 'Advisory Levels
                            nd_date_qry_str += " ([85] " & nd_op & " " & nd_value & " or " & _
                                                                "[153] " & nd_op & " " & nd_value & " or " & _
                                                                "[154] " & nd_op & " " & nd_value & ") "

                        Case "87" 'Advisory Levels
                            nd_date_qry_str += " ([87] " & nd_op & " " & nd_value & " or " & _
                                                                "[155] " & nd_op & " " & nd_value & " or " & _
                                                                "[156] " & nd_op & " " & nd_value & ") "


                        Case "16" 'Advisory Levels
                            nd_date_qry_str += " ([16] " & nd_op & " " & nd_value & " or " & _
                                                                "[121] " & nd_op & " " & nd_value & " or " & _
                                                                "[122] " & nd_op & " " & nd_value & ") "

                        Case "18" 'SNR Levels
                            nd_date_qry_str += " ([18] " & nd_op & " " & nd_value & " or " & _
                                                                "[125] " & nd_op & " " & nd_value & " or " & _
                                                                "[126] " & nd_op & " " & nd_value & ") "
                        Case "17" 'SVR Levels
                            nd_date_qry_str += " ([17] " & nd_op & " " & nd_value & " or " & _
                                                                "[123] " & nd_op & " " & nd_value & " or " & _
                                                                "[124] " & nd_op & " " & nd_value & ") "

                        Case "30" '2006 period- bad data
                            nd_date_qry_str += " ([30] " & nd_op & " " & nd_value & " or " & _
                                                                "[129] " & nd_op & " " & nd_value & " or " & _
                                                                "[130] " & nd_op & " " & nd_value & ") "


                        Case Else


                            nd_date_qry_str += " ([" & Convert.ToString(num_data_dataset.Tables(0).Rows(j).Item(0)).Replace("]", "]]") & "] " & nd_op & " " & nd_value & ") "


                    End Select
                    If j < num_data_dataset.Tables(0).Rows.Count - 1 Then nd_date_qry_str += param_op
                Next
                nd_date_qry_str += " )"
            End If

            If gmt_offset = 1 Then nd_date_qry_str = ""

            num_chr_qry += nd_date_qry_str

        End If

        If num_chr_qry <> "" Then
            rtn_qry = num_chr_qry
        End If

        If count_only = True Then
            Dim i2check = rtn_qry.IndexOf("from")
            rtn_qry = "select count(*) " & rtn_qry.Remove(0, i2check)
        End If

        sql_cmd = New SqlClient.SqlCommand
        return_data_set = New DataSet
        sql_cmd.CommandText = rtn_qry
        sql_cmd.Parameters.AddRange(sql_params.ToArray())
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_cmd.CommandTimeout = 100000
        sql_adapter.Fill(return_data_set, 0, last_n_data, "q_belmemex_motor_search")


        q_belmemex_motor_search_error = return_data_set.Tables(0).Rows.Count
        If count_only = True Then q_belmemex_motor_search_error = CInt(return_data_set.Tables(0).Rows(0)(0))

        'Now select return data for each asset 
        If count_only = False AndAlso Not return_dataset Is Nothing Then
            count_qry = "select  " & _
                    "as_db_site, as_db_id, as_type_code, asset_on_segment.asset_org_site, asset_on_segment.asset_UUID," & _
                    "user_tag_ident, lc_health_level_id,lc_criticality,lc_circuit, lc_user_as_tag, " & _
                    "segment_on_site.site_code as segment_site, asset_on_segment.segment_uuid, gmt_removed, " & _
                    "[61] as 'KW',[96] as 'HP',[98] as 'Voltage',[115] as 'FLA',[16] as 'Speed', " & _
                    "lc_manu_id, serial_number, model_number, " & _
                    "drive_manufacturer,drive_serial,drive_asset_identification, drive_voltage, drive_gmt_last_updated, drive_rstat_type_code " & _
                    "from ( " & _
                        "select " & _
                            "asset.as_db_site, asset.as_db_id, asset.as_type_code, asset.asset_org_site, asset.UUID as asset_UUID,asset.lc_health_level_id,asset.lc_criticality, lc_circuit, lc_user_as_tag, asset.user_tag_ident, " & _
                            "ref_BelmeMex_asset_type.belmemex_as_type_id,an_type_code as anc_type_code, convert(nvarchar(508),data_value) as 'data_value', " & _
                            "lc_manu_id, serial_number, model_number, " & _
                            "drive_on_asset.manufacturer as drive_manufacturer,drive_on_asset.model as drive_model,drive_on_asset.serial as drive_serial,drive_on_asset.asset_identification as drive_asset_identification, drive_on_asset.stator_voltage as drive_voltage, drive_on_asset.gmt_last_updated as drive_gmt_last_updated, drive_on_asset.rstat_type_code as drive_rstat_type_code " & _
                            "from asset_num_data " & _
                                "left join asset on asset_num_data.asset_UUID = asset.UUID " & _
                                "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " & _
                                "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " & _
                        "UNION  " & _
                        "( select " & _
                            "asset.as_db_site, asset.as_db_id, asset.as_type_code, asset.asset_org_site, asset.UUID as asset_UUID,asset.lc_health_level_id,asset.lc_criticality, lc_circuit, lc_user_as_tag, asset.user_tag_ident, " & _
                            "ref_BelmeMex_asset_type.belmemex_as_type_id,ac_type_code as anc_type_code, data_value, " & _
                            "lc_manu_id, serial_number, model_number, " & _
                            "drive_on_asset.manufacturer as drive_manufacturer,drive_on_asset.model as drive_model,drive_on_asset.serial as drive_serial,drive_on_asset.asset_identification as drive_asset_identification, drive_on_asset.stator_voltage as drive_voltage, drive_on_asset.gmt_last_updated as drive_gmt_last_updated, drive_on_asset.rstat_type_code as drive_rstat_type_code " & _
                            "from asset_chr_data " & _
                                "left join asset on asset_chr_data.asset_UUID = asset.UUID " & _
                                "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code  " & _
                                "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID)) as A " & _
                    "PIVOT ( max(data_value) for anc_type_code in ([61],[96],[98],[115],[16],[3]) ) as p " & _
                    "left join asset_on_segment on asset_on_segment.asset_UUID=p.asset_UUID  left join segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid where "


            If return_data_set.Tables(0).Rows.Count = 0 Then
                count_qry += " 1=2 "
            Else
                count_qry += " asset_on_segment.asset_UUID in ("
                For z = 0 To return_data_set.Tables(0).Rows.Count - 1
                    count_qry += "'" + return_data_set.Tables(0).Rows(z)("asset_UUID").ToString + "'"
                    If z < return_data_set.Tables(0).Rows.Count - 1 Then
                        count_qry += ", "
                    End If
                Next
                count_qry += ")"
            End If

            sql_cmd.CommandText = count_qry
            sql_cmd.CommandTimeout = 100000
            sql_adapter.SelectCommand = sql_cmd
            sql_adapter.Fill(return_dataset, 0, last_n_data, "q_belmemex_motor_search")

        End If

    End Function

    Private Shared Function CompareOperator(ByVal op As Object) As String
        Dim text = Convert.ToString(op).Trim()
        Select Case UCase(text)
            Case "=", "<>", "!=", "<", ">", "<=", ">=", "!<", "!>", "LIKE", "NOT LIKE"
                Return text
        End Select
        Throw New ArgumentException("Unsupported comparison operator: " & text)
    End Function

    Private Shared Function ColumnName(ByVal name As Object) As String
        Dim text = Convert.ToString(name).Trim()
        If text = "" OrElse Char.IsDigit(text(0)) Then Throw New ArgumentException("Invalid column name: " & text)
        For Each c As Char In text
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c) Then Throw New ArgumentException("Invalid column name: " & text)
        Next
        Return text
    End Function


End Class
End Namespace
