Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    'UPGRADE_NOTE: object return_columns may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Function q_belmemex_test_scalar_data(ByVal sql_connection As SqlConnection,
                                     ByVal sql_parameters(,) As Object,
                                     ByVal return_columns(,) As Object,
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'q_belmemex_test_scalar_data: returns the data event list the user asks for.
        '                 Inputs: sql_connection - already active sql connection object
        '                         sql_parameters(,0) - parameters to search on
        '                         sql_parameters(,1) - values to look for
        '                         return_columns(,) - what fields should be returned
        '                Outputs: fills the dataset with the test data user asked for and returns its row count
        'UPGRADE_NOTE: data_qry_string was upgraded to data_qry_string_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim data_qry_string_Renamed As String
        Dim whereClause As String = ""
        Dim data_parameter As Integer
        Dim dataCmd As New SqlCommand
        'UPGRADE_NOTE: data_adapter was upgraded to data_adapter_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim data_adapter_Renamed As New SqlDataAdapter
        Dim countOnly As Boolean
        Dim showAll As Boolean
        Dim lastNData As Boolean
        Dim lastNValue As Integer
        Dim iStart As Integer
        Dim arrStr As String()
        Dim gmt_range_at As Integer = -1

        For data_parameter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(data_parameter, 1) = "" Then
                'do nothing
            Else
                Select Case UCase(RTrim(CStr(sql_parameters(data_parameter, 0))))
                    Case "COUNT_ONLY"
                        If sql_parameters(data_parameter, 1) = 1 Then countOnly = True
                    Case "MIN_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = whereClause.Length
                        whereClause = whereClause & "BelmeMex_test_event.gmt_event >= " & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "MAX_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = whereClause.Length
                        whereClause = whereClause & "BelmeMex_test_event.gmt_event <= " & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "ADDITIONAL_GMT_EVENT_LIST"
                        arrStr = sql_parameters(data_parameter, 1).ToString.Split(","c)
                        If arrStr.Length > 0 Then
                            ' if the prev clause ends in 'and', remove the 'and'
                            ' The list widens only the date range; the other filters hold for it too.
                            whereClause = whereClause.Insert(If(gmt_range_at < 0, whereClause.Length, gmt_range_at), "(")
                            If whereClause.EndsWith("and ") Then
                                whereClause = ClsUtil.removeLastAndORInString(whereClause)
                                whereClause += " or "
                            End If

                            whereClause += "BelmeMex_test_event.gmt_event in ("
                            For iStart = 0 To arrStr.Length - 1
                                whereClause = whereClause & AddScalarQryParameter(dataCmd, arrStr(iStart))
                                If iStart < arrStr.Length - 1 Then
                                    whereClause += ","
                                End If
                            Next

                            whereClause += ")) and  "
                        End If

                    Case "NON_EAC_TESTS"
                        If sql_parameters(data_parameter, 1) = 1 Then
                            whereClause = whereClause & "BelmeMex_test_event.measurement_source != 3 and "
                        Else
                            whereClause = whereClause & "BelmeMex_test_event.measurement_source = 3 and "
                        End If
                    Case "SOURCE_FILTER"
                        Select Case sql_parameters(data_parameter, 1)
                            Case "0" ''nothing to do; all records
                            Case "1" ''eac only
                                whereClause = whereClause & "BelmeMex_test_event.measurement_source = 3 and "
                            Case "2" ''non-eac only
                                whereClause = whereClause & "BelmeMex_test_event.measurement_source != 3 and "
                        End Select

                    Case "GMT_EVENT_LIST"
                        arrStr = sql_parameters(data_parameter, 1).ToString.Split(";"c)
                        If arrStr.Length > 0 Then
                            whereClause = whereClause & "BelmeMex_test_event.gmt_event in ("
                            For iStart = 0 To arrStr.Length - 1
                                whereClause = whereClause & AddScalarQryParameter(dataCmd, arrStr(iStart))
                                If iStart < arrStr.Length - 1 Then
                                    whereClause += ","
                                End If
                            Next
                            whereClause += ") and "
                        End If
                    Case "MULTIPLE_CRITERIA_VALUES"
                        If sql_parameters(data_parameter, 1).ToString().Trim() <> "()" Then
                            whereClause = whereClause & (sql_parameters(data_parameter, 1) & " and ")
                        End If
                    Case "SHOW_ALL"
                        If sql_parameters(data_parameter, 1) = 1 Then
                            showAll = True
                        Else
                            showAll = False
                        End If
                    Case "BELMEMEX_AS_SECT_ID"
                        whereClause = whereClause & "BelmeMex_test_event." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and " & "ref_belmemex_test_mloc." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "TEST_TYPE_ID"
                        whereClause = whereClause & "BelmeMex_test_event." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and " & "ref_belmemex_test_mloc." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "ML_DB_SITE", "ML_DB_ID", "ML_TYPE_CODE"
                        whereClause = whereClause & "meas_location." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        whereClause = whereClause & "BelmeMex_test_event." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "BELMEMEX_MLOC_TYPE_ID"
                        whereClause = whereClause & "ref_belmemex_meas_loc." & sql_parameters(data_parameter, 0) & " = " & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                    Case "LAST_N_DATA"
                        lastNValue = CInt(sql_parameters(data_parameter, 1))
                        lastNData = True
                    Case Else
                        whereClause = whereClause & "BelmeMex_test_event." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "
                End Select
            End If
        Next data_parameter

        If countOnly Then
            data_qry_string_Renamed = "Select count(*) from BelmeMex_test_event "

        Else
            data_qry_string_Renamed = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_meas_loc INNER JOIN ref_belmemex_test_mloc ON ref_belmemex_meas_loc.belmemex_mloc_id = ref_belmemex_test_mloc.belmemex_mloc_id " & "and ref_belmemex_meas_loc.belmemex_as_sect_id = ref_belmemex_test_mloc.belmemex_as_sect_id" & " INNER JOIN meas_location ON ref_belmemex_meas_loc.ml_db_site = meas_location.ml_db_site AND " & "ref_belmemex_meas_loc.ml_db_id = meas_location.ml_db_id AND " & "ref_belmemex_meas_loc.ml_type_code = meas_location.ml_type_code" & " AND ref_BelmeMex_meas_loc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id" & " INNER JOIN mevent_num_data " & "ON meas_location.UUID = mevent_num_data.meas_loc_UUID INNER JOIN BelmeMex_test_event ON mevent_num_data.gmt_event = " & "BelmeMex_test_event.gmt_event AND " & "ref_BelmeMex_test_mloc.belmemex_as_sect_id = BelmeMex_test_event.belmemex_as_sect_id AND " & "     BelmeMex_test_event.asset_UUID=meas_location.asset_UUID" & " INNER JOIN eng_unit_type ON mevent_num_data.eu_db_site = eng_unit_type.eu_db_site AND " & "mevent_num_data.eu_db_id = eng_unit_type.eu_db_id AND mevent_num_data.eu_type_code = eng_unit_type.eu_type_code " & "INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id INNER JOIN ref_BelmeMex_mloc_base_type ON ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id = ref_BelmeMex_mloc_base_type.belmemex_mloc_base_type_id "

        End If
        If whereClause <> ("") Then
            data_qry_string_Renamed = data_qry_string_Renamed & " where " & whereClause & " ref_belmemex_test_mloc.mim_tech_id = 8 "

            If showAll = False Then
                data_qry_string_Renamed = data_qry_string_Renamed + " AND (ref_belmemex_test_mloc.ordering_seq > 0)"
            End If
            If Not countOnly Or lastNData Then
                data_qry_string_Renamed = data_qry_string_Renamed + " order by mevent_num_data.gmt_event desc, ref_belmemex_test_mloc.ordering_seq"
            End If
        End If

        dataCmd.CommandText = data_qry_string_Renamed
        dataCmd.Connection = sql_connection

        data_adapter_Renamed.SelectCommand = dataCmd


        data_adapter_Renamed.Fill(return_dataset, "q_belmemex_test_scalar_data")


        q_belmemex_test_scalar_data = return_dataset.Tables("q_belmemex_test_scalar_data").Rows.Count

    End Function
    'UPGRADE_NOTE: object return_columns may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Function q_belmemex_test_scalar_data_tmp(ByVal sql_connection As SqlConnection,
                                         ByVal sql_parameters(,) As Object,
                                         ByVal return_columns(,) As Object,
                                         Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'q_belmemex_test_scalar_data_tmp: returns the test measurement locations the user asks for.
        '                 Inputs: sql_connection - already active sql connection object
        '                         sql_parameters(,0) - parameters to search on
        '                         sql_parameters(,1) - values to look for
        '                         return_columns(,) - what fields should be returned
        '                Outputs: fills the dataset with the data user asked for and returns its row count
        'UPGRADE_NOTE: data_qry_string was upgraded to data_qry_string_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim data_qry_string_Renamed As String
        Dim whereClause As String = ""
        Dim data_parameter As Integer
        Dim dataCmd As New SqlCommand
        'UPGRADE_NOTE: data_adapter was upgraded to data_adapter_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim data_adapter_Renamed As New SqlDataAdapter
        Dim showAll As Boolean

        For data_parameter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(data_parameter, 1) = "" Then
                'do nothing
            Else
                Select Case UCase(RTrim(CStr(sql_parameters(data_parameter, 0))))
                    Case "SHOW_ALL"
                        If sql_parameters(data_parameter, 1) = 1 Then
                            showAll = True
                        Else
                            showAll = False
                        End If

                    Case Else
                        'leave the table name for meas_location and event data as is!!!

                        whereClause = whereClause & "ref_belmemex_test_mloc." & sql_parameters(data_parameter, 0) & "=" & AddScalarQryParameter(dataCmd, sql_parameters(data_parameter, 1)) & " and "

                End Select
            End If
        Next data_parameter

        If whereClause <> ("") Then
            whereClause = ClsUtil.removeLastAndORInString(whereClause)
        End If

        If showAll = False Then
            If Not whereClause.Trim.ToLower.EndsWith("and") And whereClause <> "" Then
                whereClause += " and  "

            End If
            whereClause += "  (ref_belmemex_test_mloc.ordering_seq > 0) "
        End If

        data_qry_string_Renamed = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " + "ref_belmemex_meas_loc  " & "INNER JOIN " + "ref_belmemex_test_mloc " + "ON " + "ref_belmemex_meas_loc.belmemex_mloc_id =" + "ref_belmemex_test_mloc.belmemex_mloc_id " + "AND " + "ref_belmemex_meas_loc.belmemex_as_sect_id =" + "ref_belmemex_test_mloc.belmemex_as_sect_id " & " INNER JOIN eng_unit_type " & "ON ref_belmemex_meas_loc.eu_db_site = eng_unit_type.eu_db_site AND ref_belmemex_meas_loc.eu_db_id = eng_unit_type.eu_db_id AND ref_belmemex_meas_loc.eu_type_code = eng_unit_type.eu_type_code " & "INNER JOIN " + "ref_BelmeMex_meas_loc_type " + "ON " + "ref_BelmeMex_meas_loc.belmemex_mloc_type_id =" + "ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id  " + "INNER JOIN " + "ref_BelmeMex_mloc_base_type " + "ON " + "ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id = " + "ref_BelmeMex_mloc_base_type.belmemex_mloc_base_type_id " + "WHERE " + "ref_belmemex_test_mloc.mim_tech_id = 8 and " & whereClause + "ORDER BY ref_belmemex_test_mloc.ordering_seq"

        dataCmd.CommandText = data_qry_string_Renamed
        dataCmd.Connection = sql_connection

        data_adapter_Renamed.SelectCommand = dataCmd


        data_adapter_Renamed.Fill(return_dataset, "q_belmemex_test_scalar_data_tmp")


        q_belmemex_test_scalar_data_tmp = return_dataset.Tables("q_belmemex_test_scalar_data_tmp").Rows.Count

    End Function

    Private Function AddScalarQryParameter(ByVal dataCmd As SqlCommand, ByVal paramValue As Object) As String
        Dim paramName As String = "@qp" & CStr(dataCmd.Parameters.Count)
        dataCmd.Parameters.AddWithValue(paramName, Convert.ToString(paramValue))
        Return paramName
    End Function

End Class
End Namespace
