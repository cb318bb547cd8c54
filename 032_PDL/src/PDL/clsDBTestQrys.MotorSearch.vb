Imports System.Data.SqlClient
Imports System.Globalization

Namespace PDL
Partial Public Class clsDBTestQrys


    Function q_belmemex_motor_search(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object,
          Optional ByVal asset_manu_criteria_dataset As DataSet = Nothing, Optional ByVal np_num_dataset As DataSet = Nothing,
          Optional ByVal np_chr_dataset As DataSet = Nothing, Optional ByVal meas_event_num_data_dataset As DataSet = Nothing,
          Optional ByVal health_level_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim assets_uuid As New List(Of String)
        Dim count_total_only As Integer
        Dim i As Integer
        Dim meas_asset_query As String = ""

        Dim include_test_query As Boolean = False
        Dim get_count_only As Boolean
        Dim test_type_id As Integer
        Dim gmt_event As Boolean = False
        Dim event_gmt As String = ""
        Dim match_all As Boolean
        Dim search_all As Boolean
        Dim site_code As String = " "
        Dim np_only_query As Boolean = True
        Dim start_num As Integer
        Dim date_search_type As Integer
        Dim np_search_query As String = ""

        ' get the user criteria
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            get_count_only = True
                        End If
                    Case "SEARCH_ALL"
                        If sql_parameters(i, 1) = 1 Then
                            search_all = True
                        Else
                            search_all = False
                        End If
                    Case "TEST_TYPE_ID"
                        include_test_query = True
                        test_type_id = sql_parameters(i, 1)
                    Case "SITE_CODE"
                        site_code &= " site_code='" & sqlText(sql_parameters(i, 1)) & "' and "
                    Case "MATCH_ALL"
                        If sql_parameters(i, 1) = "0" Then
                            match_all = False
                        Else
                            match_all = True
                        End If
                    Case "GMT_EVENT"
                        gmt_event = True
                        event_gmt = sql_parameters(i, 1)
                    Case "DATESEARCHTYPE"
                        date_search_type = sql_parameters(i, 1)
                    Case "BELMEMEX_AS_TYPE_ID"
                        site_code &= " belmemex_as_type_id='" & sqlText(sql_parameters(i, 1)) & "' and "
                    Case "LAST_N_DATA"
                        start_num = sql_parameters(i, 1)
                End Select
            End If
        Next
        site_code = ClsUtil.removeLastAndORInString(site_code)

        If Not meas_event_num_data_dataset Is Nothing Or include_test_query = True Or gmt_event = True And date_search_type > 0 Then
            np_only_query = False
        End If

        ' get the nameplate or np_only query
        Dim asset_np_only_ds As DataSet = advancedSearchNamePlateQuery(sql_connection, np_num_dataset, np_chr_dataset, asset_manu_criteria_dataset,
            health_level_dataset, site_code, np_only_query, np_search_query)
        ' get uuids from np query
        If Not asset_np_only_ds Is Nothing Then
            For Each np_row As DataRow In asset_np_only_ds.Tables(0).Rows
                assets_uuid.Add(np_row.Item("asset_uuid").ToString)
            Next
        End If

        ' test query return all non-specific asset results that match the all test critieria
        Dim asset_test_only_ds As DataSet = advancedSearchTestQuery(sql_connection, meas_event_num_data_dataset, test_type_id,
            gmt_event, event_gmt, date_search_type, match_all, Not np_only_query, np_search_query)

        If Not asset_test_only_ds Is Nothing Then
            ' clear how to get all the test assets
            assets_uuid.Clear()
            ' get the uuids and put them into assets_uuid
            If asset_test_only_ds.Tables(0).Rows.Count > 0 Then
                For Each asset_results_row As DataRow In asset_test_only_ds.Tables(0).Rows
                    assets_uuid.Add(asset_results_row.Item("asset_uuid").ToString)
                Next
            End If
        End If

        ' how to get all the assets from the np only query and the asset results form the tests
        count_total_only = assets_uuid.Count
        If get_count_only = False Then
            ' need to get the tests for
            meas_asset_query = "select  as_db_site, as_db_id, as_type_code, asset_on_segment.asset_org_site, asset_on_segment.asset_UUID,user_tag_ident, " +
            "lc_health_level_id,lc_criticality,lc_circuit, lc_user_as_tag, segment_on_site.site_code as segment_site, asset_on_segment.segment_uuid, " +
            "[61] as 'KW',[96] as 'HP',[98] as 'Voltage',[115] as 'FLA',[16] as 'Speed', lc_manu_id, serial_number, model_number, drive_manufacturer," +
            "drive_serial,drive_asset_identification, drive_voltage, drive_gmt_last_updated, drive_rstat_type_code from ( select asset.as_db_site, asset.as_db_id, " +
            "asset.as_type_code, asset.asset_org_site, asset.UUID as asset_UUID,asset.lc_health_level_id,asset.lc_criticality, lc_circuit, lc_user_as_tag, " +
            "asset.user_tag_ident, ref_BelmeMex_asset_type.belmemex_as_type_id,an_type_code as anc_type_code, convert(nvarchar(508),data_value) as " +
            "'data_value', lc_manu_id, serial_number, model_number, drive_on_asset.manufacturer as drive_manufacturer,drive_on_asset.model as drive_model," +
            "drive_on_asset.serial as drive_serial,drive_on_asset.asset_identification as drive_asset_identification, drive_on_asset.stator_voltage as " +
            "drive_voltage, drive_on_asset.gmt_last_updated as drive_gmt_last_updated, drive_on_asset.rstat_type_code as drive_rstat_type_code from asset_num_data " +
            "left join asset on asset_num_data.asset_UUID = asset.UUID left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and " +
            "asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code left join drive_on_asset on " +
            "asset.UUID = drive_on_asset.asset_UUID ) as A PIVOT ( max(data_value) for anc_type_code in " +
            "([61],[96],[98],[115],[16]) ) as p " +
            "left join asset_on_segment on asset_on_segment.asset_UUID=p.asset_UUID  left join segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid " +
            "where "
            ' np only query with no test attributes or unspecified test query returning no rows
            If assets_uuid.Count = 0 Then
                meas_asset_query += " 1=2 "
            Else
                ' dealing with test results or np_only query results
                meas_asset_query += " asset_on_segment.asset_UUID in ("
                For j = 0 To assets_uuid.Count - 1
                    meas_asset_query += "'" + assets_uuid(j) + "'"
                    If j < assets_uuid.Count - 1 Then
                        meas_asset_query += ", "
                    End If
                Next
                meas_asset_query += ")"
            End If

            Dim ds As New DataSet
            Dim SqlCmd = New SqlClient.SqlCommand
            Dim da As New SqlDataAdapter
            Dim return_single_ds As New DataSet

            SqlCmd.CommandText = meas_asset_query
            SqlCmd.Connection = sql_connection
            SqlCmd.CommandTimeout = 100000
            da.SelectCommand = SqlCmd
            da.Fill(return_dataset, 0, start_num, "q_belmemex_motor_search")
        End If
        Return count_total_only
    End Function


    Private Function advancedSearchNamePlateQuery(ByVal sql_connection As SqlConnection, ByVal np_num_dataset As DataSet, ByVal np_chr_dataset As DataSet,
        ByVal asset_nameplate_criteria_dataset As DataSet, ByVal health_level_dataset As DataSet, ByVal asset_filter As String,
        ByVal generate_asset_np_dataset As Boolean, ByRef return_query As String) As DataSet

        Dim start_num As Integer
        Dim strQuery As String = ""
        Dim meas_asset_by_asset_num_np As String = ""

        'Foreach ( row in users filter):
        meas_asset_by_asset_num_np = asset_filter
        If Not asset_nameplate_criteria_dataset Is Nothing Then
            For i As Integer = 0 To asset_nameplate_criteria_dataset.Tables(0).Rows.Count - 1
                meas_asset_by_asset_num_np += " and "
                With asset_nameplate_criteria_dataset.Tables(0).Rows(i)
                    If RTrim(.Item(0)).ToUpper.StartsWith("DRIVE_") = True Then
                        meas_asset_by_asset_num_np &= ColumnName(.Item(0)).Replace("drive_", "drive_on_asset.") + "='" & sqlText(.Item(1)) & "' "
                    Else
                        Select Case UCase(RTrim(.Item(0)))
                            Case "LC_CRITICALITY"
                                meas_asset_by_asset_num_np &= " ( " & .Item(0) & " " & SafeCompareOp(.Item(2)) & " '" & sqlText(.Item(1)) & "' and lc_criticality is not null and lc_criticality < 'zzzzz') "
                            Case "BELMEMEX_AS_TYPE_ID"
                                meas_asset_by_asset_num_np &= " belmemex_as_type_id='" & sqlText(.Item(1)) & "' "
                            Case Else
                                meas_asset_by_asset_num_np &= ColumnName(.Item(0)) & "=N'" & sqlText(.Item(1)) & "' "
                        End Select
                    End If
                End With
            Next
        End If

        If Not health_level_dataset Is Nothing Then
            If health_level_dataset.Tables(0).Rows.Count > 0 Then
                meas_asset_by_asset_num_np = meas_asset_by_asset_num_np + " and " + _clsDBGlobs.BuildParamList("HealthLevel", health_level_dataset, 0, False, False, False)
            End If
        End If

        If np_num_dataset Is Nothing And np_chr_dataset Is Nothing Then
            ' there is no user criteria on any of the nameplate values, so we just use the base query
            strQuery = "select distinct asset.UUID as asset_UUID from asset " +
                "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " +
                "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " +
                "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " +
                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID where " + meas_asset_by_asset_num_np
        Else
            ' only alter these numbers when user query is not empty
            If Not np_num_dataset Is Nothing Then
                ' we need to group the numeric values by type_code
                Dim nc_query As String = ""
                strQuery = strQuery + "select distinct asset.UUID as asset_UUID from asset_num_data " +
                    "left join asset on asset_num_data.asset_UUID = asset.UUID " +
                    "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " +
                    "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " +
                    "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " +
                    "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID where " + meas_asset_by_asset_num_np

                If np_num_dataset.Tables(0).Rows.Count > 0 Then
                    nc_query = " and "
                    For x As Integer = 0 To np_num_dataset.Tables(0).Rows.Count - 1
                        'as_type_code replaced by belmemex_as_nc_type_id

                        Select Case np_num_dataset.Tables(0).Rows(x)(0).ToString
                            Case "9" 'VOLTAGE
                                nc_query &= " (an_type_code=98 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case "13" 'KVA
                                nc_query &= " (an_type_code=123 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case "34" 'HP
                                nc_query &= " (an_type_code=16 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case "10" 'FLA
                                nc_query &= " (an_type_code=115 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case "8" 'Power/KW
                                nc_query &= " (an_type_code=96 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case "7" 'Speed
                                nc_query &= " (an_type_code=61 and convert(float,data_value) " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(x)(2), np_num_dataset.Tables(0).Rows(x)(1)) & ") "
                            Case Else
                                nc_query &= " (num_or_chr ='N' and belmemex_as_nc_type_id =" & Long.Parse(np_num_dataset.Tables(0).Rows(x)(0).ToString, CultureInfo.InvariantCulture) & " and " &
                                "data_value " & SafeCompareOp(np_num_dataset.Tables(0).Rows(x)(2)) & "N'" & sqlText(np_num_dataset.Tables(0).Rows(x)(1)) & "') "
                        End Select
                        'check to see if the '=' for the current select
                        If x < np_num_dataset.Tables(0).Rows.Count - 1 Then
                            nc_query += " and "
                        End If
                    Next
                End If
                strQuery = strQuery + nc_query
            End If

            If Not np_chr_dataset Is Nothing Then ' there is at least 1 row in the text table
                ' get the query that has all of the text rows that a user specified
                Dim ac_query As String = ""
                If Not np_num_dataset Is Nothing Then
                    strQuery = strQuery + "  and asset.UUID in ("
                End If

                strQuery = strQuery + "select distinct asset.UUID as asset_UUID from asset_chr_data " +
                    "left join asset on asset_chr_data.asset_UUID = asset.UUID " +
                    "left join asset_on_segment on asset_on_segment.asset_UUID = asset.UUID " +
                    "left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id =ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code " +
                    "left join drive_on_asset on asset.UUID = drive_on_asset.asset_UUID " +
                    "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID where " + meas_asset_by_asset_num_np

                For x As Integer = 0 To np_chr_dataset.Tables(0).Rows.Count - 1
                    Select Case np_chr_dataset.Tables(0).Rows(x)(0).ToString
                        Case "1"  ' building code
                            ac_query = ac_query + " and "
                            ac_query &= " (ac_type_code =3 and data_value='" & sqlText(np_chr_dataset.Tables(0).Rows(x)(1)) & "') "
                        Case Else
                    End Select
                Next
                strQuery = strQuery + ac_query

                If Not np_num_dataset Is Nothing Then
                    strQuery = strQuery + ")"
                End If
            End If
        End If
        return_query = strQuery

        If generate_asset_np_dataset = True Then
            Dim asset_np_ds As New DataSet
            Dim SqlCmd = New SqlClient.SqlCommand
            Dim da As New SqlDataAdapter
            SqlCmd.CommandText = strQuery
            SqlCmd.Connection = sql_connection
            da.SelectCommand = SqlCmd
            SqlCmd.CommandTimeout = 100000
            da.Fill(asset_np_ds, 0, start_num, "asset_results")
            Return asset_np_ds
        Else
            Return Nothing
        End If
    End Function

    Private Function sqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString.Replace("'", "''")
    End Function

End Class

End Namespace
