Imports belmemex.util
Imports belmemex.util.General
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Xpath

Namespace PDL
Partial Public Class clsPDSProcess

    Public Function getUserTSByTmpID(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Dim temp_dataset As DataSet = New DataSet
        Try
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            Call getQueryInfoFromXML("q_belmemex_ts_user_global", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_global(sql_conn, incoming_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_global_num_data", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_global_num_data(sql_conn, incoming_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_probe", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_probe(sql_conn, incoming_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_test_location", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_test_location(sql_conn, incoming_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_list_values", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_list_values(sql_conn, New String(,) {}, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            return_dataset.Merge(getTestProbeDataset(connection_string, New String(,) {}, level_2_qry_xml, ""))

            Dim asset_type_params(0, 2) As String
            asset_type_params(0, 0) = "belmemex_as_type_id"
            asset_type_params(0, 1) = CStr(return_dataset.Tables("q_belmemex_ts_user_global").Rows(0)("belmemex_asset_type"))
            asset_type_params(0, 2) = "1"

            Call getQueryInfoFromXML("q_belmemex_test_locations_by_belmemex_asset_type", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_test_locations_by_belmemex_asset_type(sql_conn, asset_type_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_test_loc_items_by_location", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_test_loc_items_by_location(sql_conn, asset_type_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_probe_by_model", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_probe_by_model(sql_conn, incoming_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()
        Catch ex As Exception
        End Try
        Return return_value
    End Function

    Friend Function getModelDataSetWithTemplateData(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim return_dataset As DataSet = New DataSet
        Dim temp_dataset As DataSet = New DataSet
        Dim query_xml_nodes As Object(,) = Nothing
        Dim model_params As String(,) = changeParams(incoming_params, New String() {"model_db_site", "model_db_id", "model_id"})
        Dim asset_params As String(,) = changeParams(incoming_params, New String() {"as_db_site", "as_db_id", "as_type_code"})
        Dim ts_tmp_id As String = ""
        Dim aa_tmp_id As String = ""
        Try
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            return_dataset = getListFromDBUsingLookupXML("getModel", connection_string, model_params, level_2_qry_xml, row_count)
            return_dataset.Merge(getListFromDBUsingLookupXML("getModelNumData", connection_string, model_params, level_2_qry_xml, row_count))

            Call getQueryInfoFromXML("query_md_chr_data", level_2_qry_xml, query_xml_nodes)
            Call _clsDBModel.query_md_chr_data(sql_conn, model_params, query_xml_nodes, temp_dataset)
            If isValidDataset(temp_dataset) Then
                If isValidDatatable(temp_dataset.Tables("model_chr_data")) Then
                    If Not temp_dataset.Tables("model_chr_data").Columns.Contains("data_value") Then
                        temp_dataset.Tables("model_chr_data").Columns.Add("data_value")
                    End If
                End If
            End If
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBModel.q_belmemex_mf_list(sql_conn, New String(,) {}, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBAsset.q_belmemex_np_value_list(sql_conn, New String(,) {}, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, query_xml_nodes)
            Call _clsDBAsset.q_belmemex_groups(sql_conn, asset_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_global_by_model", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_global_by_model(sql_conn, model_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            ts_tmp_id = CStr(return_dataset.Tables("model").Rows(0)("lc_ts_tmp_id"))
            aa_tmp_id = CStr(return_dataset.Tables("model").Rows(0)("lc_aa_tmp_id"))
            Dim aa_params As String(,) = {{"user_g_aa_id", aa_tmp_id, "3"}}
            Dim ts_params As String(,) = {{"user_g_ts_id", ts_tmp_id, "3"}}

            Call getQueryInfoFromXML("q_belmemex_ts_user_global_num_data", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_global_num_data(sql_conn, ts_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_probe", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_probe(sql_conn, ts_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_ts_user_test_locations_by_user_g_ts_id", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_user_test_locations_by_user_g_ts_id(sql_conn, ts_params, query_xml_nodes, temp_dataset)
            temp_dataset.Tables("q_belmemex_ts_user_test_location_by_user_g_ts_id").TableName = "q_belmemex_ts_user_test_locations"
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_aa_by_user_global", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_aa_by_user_global(sql_conn, aa_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_user_faultzone_desc", level_2_qry_xml, query_xml_nodes)
            Call _clsDBMsgs.q_user_faultzone_desc(sql_conn, aa_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_user_faultzone_rec", level_2_qry_xml, query_xml_nodes)
            Call _clsDBMsgs.q_user_faultzone_rec(sql_conn, aa_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_user_mloc_base_type_desc_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBMsgs.q_user_mloc_base_type_desc_list(sql_conn, aa_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Return return_dataset
        Catch ex As Exception
            ex.Source = "getModelDataSetWithTemplateData"
            Throw ex
        End Try
    End Function

    Friend Function getModelDataSet(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim return_dataset As DataSet = New DataSet
        Dim temp_dataset As DataSet = New DataSet
        Dim query_xml_nodes As Object(,) = Nothing
        Dim model_params As String(,) = changeParams(incoming_params, New String() {"model_db_site", "model_db_id", "model_id"})
        Dim asset_params As String(,) = changeParams(incoming_params, New String() {"as_db_site", "as_db_id", "as_type_code"})
        Try
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            return_dataset = getListFromDBUsingLookupXML("getModel", connection_string, model_params, level_2_qry_xml, row_count)
            return_dataset.Merge(getListFromDBUsingLookupXML("getModelNumData", connection_string, model_params, level_2_qry_xml, row_count))

            Call getQueryInfoFromXML("query_md_chr_data", level_2_qry_xml, query_xml_nodes)
            Call _clsDBModel.query_md_chr_data(sql_conn, model_params, query_xml_nodes, temp_dataset)
            If isValidDataset(temp_dataset) Then
                If isValidDatatable(temp_dataset.Tables("model_chr_data")) Then
                    If Not temp_dataset.Tables("model_chr_data").Columns.Contains("data_value") Then
                        temp_dataset.Tables("model_chr_data").Columns.Add("data_value")
                    End If
                End If
            End If
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBModel.q_belmemex_mf_list(sql_conn, New String(,) {}, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBAsset.q_belmemex_np_value_list(sql_conn, New String(,) {}, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Call getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, query_xml_nodes)
            Call _clsDBAsset.q_belmemex_groups(sql_conn, asset_params, query_xml_nodes, temp_dataset)
            return_dataset.Merge(temp_dataset)
            temp_dataset.Clear()

            Return return_dataset
        Catch ex As Exception
            ex.Source = "getModelDataSet"
            Throw ex
        End Try
    End Function

    Friend Function getModelByAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String, Optional ByVal asset_list_dataset As DataSet = Nothing) As DataSet
        Dim return_dataset As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim query_xml_nodes As Object(,) = Nothing
        Try
            sql_conn = initializeConnection(connection_string)
            Call getQueryInfoFromXML("query_md_by_asset", level_2_qry_xml, query_xml_nodes)
            row_count = CStr(_clsDBModel.query_md_by_asset(sql_conn, incoming_params, query_xml_nodes, asset_list_dataset, return_dataset))
            Return return_dataset
        Catch ex As Exception
            ex.Source = "getModelByAsset"
            Throw ex
        Finally
            sql_conn.Close()
            sql_conn = Nothing
            return_dataset = Nothing
        End Try
    End Function

    Friend Function getAssetModelByAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String, Optional ByVal asset_list_dataset As DataSet = Nothing) As DataSet
        Dim return_dataset As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim query_xml_nodes As Object(,) = Nothing
        Try
            sql_conn = initializeConnection(connection_string)
            Call getQueryInfoFromXML("q_belmemex_as_mod_list", level_2_qry_xml, query_xml_nodes)
            row_count = CStr(_clsDBModel.q_belmemex_as_mod_list_by_asset_list(sql_conn, incoming_params, query_xml_nodes, asset_list_dataset, return_dataset))
            Return return_dataset
        Catch ex As Exception
            ex.Source = "getAssetModelByAsset"
            Throw ex
        Finally
            sql_conn.Close()
            sql_conn = Nothing
            return_dataset = Nothing
        End Try
    End Function

    Public Function getAssetAssignmentSummaryList(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef asset_list_dataset As DataSet, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Try
            Call getQueryInfoFromXML("q_belmemex_as_list_assign_summary_list", level_2_qry_xml, query_xml_nodes)
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            return_value = _clsDBAsset.q_belmemex_as_list_assign_summary_list(sql_conn, incoming_params, query_xml_nodes, asset_list_dataset, return_dataset)
        Catch ex As Exception
            ex.Source = "getAssetAssignmentSummaryList"
            Throw ex
        End Try
        Return return_value
    End Function

    Public Function getCalibrationValuesList(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Dim show_data_value As Boolean = True
        Try
            Dim sql_conn As SqlConnection
            Dim param_idx As Integer
            For param_idx = 0 To UBound(incoming_params, 1)
                If incoming_params(param_idx, 1) <> "" Then
                    If UCase(RTrim(CStr(incoming_params(param_idx, 0)))) = "SHOW_DATA_VALUE" Then
                        show_data_value = CBool(incoming_params(param_idx, 1))
                    End If
                End If
            Next
            If show_data_value Then
                Call getQueryInfoFromXML("q_belmemex_cal_val_list", level_2_qry_xml, query_xml_nodes)
            Else
                Call getQueryInfoFromXML("q_belmemex_cal_val_list_no_data_value", level_2_qry_xml, query_xml_nodes)
            End If
            sql_conn = initializeConnection(connection_string)
            return_value = _clsDBTest.q_belmemex_cal_val_list(sql_conn, incoming_params, query_xml_nodes, return_dataset)
        Catch ex As Exception
            ex.Source = "getCalibrationValuesList"
            Throw ex
        End Try
        Return return_value
    End Function

    Public Function getEAMConfigurationHistory(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Dim show_data_value As Boolean = True
        Try
            Dim sql_conn As SqlConnection
            Dim param_idx As Integer
            For param_idx = 0 To UBound(incoming_params, 1)
                If incoming_params(param_idx, 1) <> "" Then
                    If UCase(RTrim(CStr(incoming_params(param_idx, 0)))) = "SHOW_DATA_VALUE" Then
                        show_data_value = CBool(incoming_params(param_idx, 1))
                    End If
                End If
            Next
            If show_data_value Then
                Call getQueryInfoFromXML("q_belmemex_eam_configuration_history", level_2_qry_xml, query_xml_nodes)
            Else
                Call getQueryInfoFromXML("q_belmemex_eam_configuration_history_no_data_value", level_2_qry_xml, query_xml_nodes)
            End If
            sql_conn = initializeConnection(connection_string)
            return_value = _clsDBEACQrys.q_belmemex_eam_configuration_history(sql_conn, incoming_params, query_xml_nodes, return_dataset)
        Catch ex As Exception
            ex.Source = "getEAMConfigurationHistory"
            Throw ex
        End Try
        Return return_value
    End Function

    Public Function getAssetUserAA(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef asset_filter_dataset As DataSet, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Try
            Call getQueryInfoFromXML("q_belmemex_aa_user_global_by_asset", level_2_qry_xml, query_xml_nodes)
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            return_value = _clsDBTest.q_belmemex_aa_user_global_by_asset(sql_conn, incoming_params, query_xml_nodes, asset_filter_dataset, return_dataset)
        Catch ex As Exception
            ex.Source = "getAssetUserAA"
            Throw ex
        End Try
        Return return_value
    End Function

    Public Function getModelUserAA(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef model_filter_dataset As DataSet, ByRef return_dataset As DataSet) As Integer
        Dim return_value As Integer
        Dim query_xml_nodes As Object(,) = Nothing
        Try
            Call getQueryInfoFromXML("q_belmemex_aa_user_global_by_model", level_2_qry_xml, query_xml_nodes)
            Dim sql_conn As SqlConnection = initializeConnection(connection_string)
            return_value = _clsDBModel.q_belmemex_aa_user_global_by_model(sql_conn, incoming_params, query_xml_nodes, model_filter_dataset, return_dataset)
        Catch ex As Exception
            ex.Source = "getModelUserAA"
            Throw ex
        End Try
        Return return_value
    End Function

    Public Function getTableTemplate(ByVal connection_string As String, ByRef table_name As String) As DataSet
        Dim sql_conn As SqlConnection = initializeConnection(connection_string)
        Dim return_dataset As DataSet = New DataSet
        Call _clsDBGlobals.GetTableTemplate(sql_conn, table_name, return_dataset)
        Return return_dataset
    End Function

#Region " Sync Methods"

#Region "Testset Setup sync methods"

    '''
    ''' <summary>
    ''' Retrieves the test setup information for a test based on the test type
    ''' </summary>
    ''' <param name="connection_string">
    ''' Database to retrieve the information from
    ''' </param>
    ''' <param name="incoming_params">
    ''' Array of parameters to query by
    ''' </param>
    ''' <param name="level_2_qry_xml">
    ''' XMLDocument of queries used
    ''' </param>
    ''' <param name="test_type_list_dataset">
    ''' Dataset of test_types under a category
    ''' </param>
    ''' <param name="return_dataset">
    ''' Dataset containing the test setup by test type
    ''' </param>
    '''
    Public Function getTestSetupByTestType(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByVal test_type_list_dataset As DataSet, ByRef return_dataset As DataSet) As Integer
        Dim num_data_dataset As DataSet = New DataSet
        Dim ts_locations As DataSet = New DataSet
        Dim query_xml_nodes As Object(,) = Nothing
        Dim sql_conn As New SqlConnection
        Try
            sql_conn = initializeConnection(connection_string)
            Call getQueryInfoFromXML("q_belmemex_ts_num_data_by_asset_with_ts_caption", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_num_data_by_asset_with_ts_caption(sql_conn, incoming_params, query_xml_nodes, num_data_dataset, test_type_list_dataset)

            ts_locations = New DataSet()
            Call getQueryInfoFromXML("q_belmemex_ts_test_locations_by_asset_id", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_test_locations_by_asset_id(sql_conn, incoming_params, query_xml_nodes, ts_locations, test_type_list_dataset)
            num_data_dataset.Merge(ts_locations)

            ts_locations = New DataSet()
            Call getQueryInfoFromXML("q_belmemex_ts_probe", level_2_qry_xml, query_xml_nodes)
            Call _clsDBTest.q_belmemex_ts_probe(sql_conn, incoming_params, query_xml_nodes, ts_locations, test_type_list_dataset)
            num_data_dataset.Merge(ts_locations)
            num_data_dataset.DataSetName = "Test Setup"

            return_dataset = num_data_dataset
        Catch ex As Exception
            ex.Source = "getTestSetupByTestType"
            Throw ex
        Finally
            sql_conn.Close()
        End Try

    End Function


#End Region

    Friend Sub insertDataSyncRef(ByVal connection_string As String, ByRef insoming_dataset As DataSet, ByVal where_clause As String)
        Dim sql_trans As SqlTransaction = Nothing

        If Not isValidDataset(insoming_dataset) Then
            Exit Sub
        End If

        Dim table As DataTable = insoming_dataset.Tables(0)
        If Not isValidDatatable(table) Then
            Exit Sub
        End If

        Dim sql_conn As SqlConnection = Nothing
        Try
            sql_conn = initializeConnection(connection_string)
            sql_trans = sql_conn.BeginTransaction
            For Each tbl As DataTable In insoming_dataset.Tables
                Call insertDataSyncRefTable(sql_conn, sql_trans, tbl.TableName, tbl, where_clause)
            Next
            sql_trans.Commit()
            sql_conn.Close()
        Catch ex As Exception
            If sql_trans IsNot Nothing Then
                sql_trans.Rollback()
            End If
            Throw ex
        Finally
            If sql_conn IsNot Nothing Then
                sql_conn.Close()
            End If
        End Try
    End Sub

    '
    ' This function will take a datatable and insert or update the data to the database.
    '
    Public Function insertDataSyncRefTable(ByRef sql_conn As SqlConnection, ByRef sql_trans As SqlTransaction, ByVal table_name As String, ByRef incoming_datatable As DataTable, where_clause As String) As Integer

        Dim return_value As Integer
        If Not isValidDatatable(incoming_datatable) Then
            Exit Function
        End If

        Select Case table_name
            Case "ref_BelmeMex_test_event_num_prop",
                 "ref_BelmeMex_sect_test_type",
                 "ref_BelmeMex_test_text",
                 "BelmeMex_test_location"
                ' We will ignore this data, unless we want the ability to add/remove, etc. in the future
            Case Else
                Dim table_data As DataSet = New DataSet
                Try
                    Dim sql_command As String
                    Dim sql_condition As String
                    Dim data_adapter As SqlDataAdapter
                    Dim cmd_builder As SqlCommandBuilder

                    Dim temp_table As DataTable
                    Dim rows As DataRow()
                    Dim existing_row As DataRow
                    Dim is_new_row As Boolean
                    Try
                        data_adapter = New SqlDataAdapter("SELECT column_name from INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE OBJECTPROPERTY(OBJECT_ID(constraint_name), 'IsPrimaryKey') = 1 AND table_name = @table_name", sql_conn)
                        data_adapter.SelectCommand.Parameters.AddWithValue("@table_name", table_name)
                        cmd_builder = New SqlCommandBuilder(data_adapter)
                        data_adapter.SelectCommand.Transaction = sql_trans
                        data_adapter.Fill(table_data)
                        If table_data.Tables(0).Rows.Count > 0 Then
                            Dim Key(table_data.Tables(0).Rows.Count - 1) As DataColumn
                            Dim keyidx As Integer

                            For keyidx = 0 To table_data.Tables(0).Rows.Count - 1
                                Key(keyidx) = incoming_datatable.Columns.Item(table_data.Tables(0).Rows(keyidx)(0))
                            Next

                            incoming_datatable.PrimaryKey = Key

                        End If
                    Catch ex As Exception
                    End Try
                    If incoming_datatable.PrimaryKey.Length = 0 AndAlso table_data.Tables.Count > 0 AndAlso table_data.Tables(0).Rows.Count > 0 Then
                        Throw New Exception("No key columns available for table " & table_name)
                    End If
                    temp_table = New DataTable(incoming_datatable.TableName)
                    Dim quoted_table_name As String = New SqlCommandBuilder().QuoteIdentifier(table_name)
                    data_adapter = New SqlDataAdapter("select * from " + quoted_table_name + " " + where_clause, sql_conn)
                    cmd_builder = New SqlCommandBuilder(data_adapter)
                    data_adapter.SelectCommand.Transaction = sql_trans
                    data_adapter.Fill(temp_table)

                    For Each source_row As DataRow In incoming_datatable.Rows
                        sql_condition = ""
                        Dim key_ctr As Integer
                        For key_ctr = 0 To incoming_datatable.PrimaryKey.Length - 1
                            Dim field_name As String = incoming_datatable.PrimaryKey(key_ctr).ColumnName
                            sql_condition &= field_name & "='" & source_row.Item(field_name).ToString.Replace("'", "''") & "'"
                            If key_ctr < incoming_datatable.PrimaryKey.Length - 1 Then
                                sql_condition &= " and "
                            End If
                        Next

                        rows = temp_table.Select(sql_condition)
                        If rows.Length > 0 Then
                            is_new_row = False
                            existing_row = rows(0)
                        Else
                            is_new_row = True
                            existing_row = temp_table.NewRow()
                        End If
                        For Each column As DataColumn In temp_table.Columns
                            Dim add_column As Boolean
                            add_column = True

                            If incoming_datatable.Columns.Contains(column.ColumnName) Then

                                ' If the value exists in the table which is being updated then we check if this value is a key value of the incoming table or not
                                If existing_row(column.ColumnName) IsNot DBNull.Value Then
                                    For Each pkeyObj As DataColumn In incoming_datatable.PrimaryKey
                                        If pkeyObj.ColumnName = column.ColumnName Then
                                            add_column = False
                                            Exit For
                                        End If
                                    Next
                                Else
                                    add_column = True
                                End If
                                If add_column Then
                                    existing_row.Item(column.ColumnName) = source_row.Item(column.ColumnName)
                                End If
                            End If
                        Next

                        If is_new_row Then
                            temp_table.Rows.Add(existing_row)
                        End If
                    Next

                    If data_adapter.UpdateCommand Is Nothing Then
                        data_adapter.UpdateCommand = cmd_builder.GetUpdateCommand
                    End If
                    data_adapter.UpdateCommand.Transaction = sql_trans
                    If data_adapter.InsertCommand Is Nothing Then
                        data_adapter.InsertCommand = cmd_builder.GetInsertCommand
                    End If
                    data_adapter.InsertCommand.Transaction = sql_trans

                    Dim aChanges As DataTable
                    aChanges = temp_table.GetChanges()

                    If Not isValidDatatable(aChanges) Then
                        Return 0
                    End If

                    return_value = data_adapter.Update(temp_table)

                    Return return_value

                Catch ex As Exception
                    Call Debug.DisplayError(ex, "insert sync")
                    If ex.Message.ToLower.Contains("violation of primary key") Then
                        ' ignore errors if it is a primary key violation
                    Else
                        Throw ex
                    End If
                End Try
        End Select

    End Function

    Protected Function getAssetDataSyncMessageIDList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim return_dataset As BelmemexDataset = New BelmemexDataset
        Dim msg_dataset As BelmemexDataset = New BelmemexDataset
        Dim query_xml_nodes As Object(,) = Nothing
        Dim sql_conn As New SqlConnection
        Try
            sql_conn = initializeConnection(connection_string)
            getQueryInfoFromXML("q_belmemex_asset_sync_msg_list", level_2_qry_xml, query_xml_nodes)
            Call _clsDBMsgs.q_belmemex_asset_sync_msg_list(sql_conn, incoming_params, query_xml_nodes, msg_dataset)
            return_dataset.Merge(msg_dataset)
            msg_dataset.Clear()
            Return return_dataset
        Catch ex As Exception
            Dim new_exception As Exception = New Exception("Error getting asset msg list", ex)
            new_exception.Source = "PDS::getAssetDataSyncMessageIDList"
            Throw new_exception
        End Try
    End Function


#End Region

End Class
End Namespace
