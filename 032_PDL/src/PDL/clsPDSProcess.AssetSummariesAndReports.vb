' Builds a multi-table test-event template dataset and wraps stored queries for assets, segments,
' messages, agent groups and reports. Each method fetches a named query definition from
' level_2_qry_xml with General.getQueryInfoFromXML, opens a connection with
' General.initializeConnection, and hands the connection, the caller's parameters and that
' definition to a _clsDB* helper that fills the ByRef datasets. getBelmeMexTestTemplate chains
' four queries, XML template files from the Req folder and two lookups into one result, and
' rethrows its errors. The public methods catch exceptions and return a default result instead.
Imports System.Data.SqlClient
Imports System.IO
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess


    ''' <summary>
    ''' Returns the dataset from generateTestEventTemplate with more tables merged in: event-number
    ''' data, mevent_num_data, belmemex_sp_raw_data, meas_event and the channel test setup, plus SPA
    ''' peak and alarm lookups when raw mloc rows exist. incoming_params is a rows-by-three array,
    ''' one parameter per row. row_count is handed on to getListFromDBUsingLookupXML.
    ''' </summary>
    Private Function getBelmeMexTestTemplate(ByVal connection_string As String, _
                                         ByVal incoming_params(,) As String, _
                                         ByVal level_2_qry_xml As Xml.XmlDocument, _
                                         ByRef row_count As String) As DataSet

        ' belmemex_test_ds only collects the four temporary query results. struct_ds is refilled
        ' from each template file. belmemex_test_template_ds gathers everything that is returned.
        Dim belmemex_test_ds As BelmemexDataset = New BelmemexDataset '(new dataset object is "strongly typed" to include established tables)
        Dim struct_ds As BelmemexDataset = New BelmemexDataset
        Dim belmemex_test_template_ds As BelmemexDataset = New BelmemexDataset

        Dim s_conn As SqlConnection = New SqlConnection
        Dim qry_params(,) As Object = Nothing

        ' Gives one more row than incoming_params with the same three columns. For 2 rows, Length
        ' is 6 and 6/3 is 2, so the array is (2,2), nine cells. Array.Copy of 6 elements in
        ' row-major order fills rows 0 and 1 exactly and leaves row 2 free. With no rows, only the
        ' appended row exists.
        Dim incoming_params_2(CInt(incoming_params.Length / 3), 2) As String
        Array.Copy(incoming_params, incoming_params_2, incoming_params.Length)

        Try

            ' Built from the unmodified incoming_params. Every later Merge and copy adds to the
            ' tables this returns.
            belmemex_test_template_ds = generateTestEventTemplate(incoming_params)
            s_conn = General.initializeConnection(connection_string)

            ' Fills the spare last row so the extended array carries show_all = "1" after the
            ' caller's own parameters.
            incoming_params_2(CInt(incoming_params.Length / 3), 0) = "show_all"
            incoming_params_2(CInt(incoming_params.Length / 3), 1) = "1"
            incoming_params_2(CInt(incoming_params.Length / 3), 2) = "3"

            Dim incoming_params_param_names_2() As String = {"test_type_id", "belmemex_as_sect_id", _
                                                             "show_all"}

            ' p3 is used only by the event-number query. It comes from the extended array, so
            ' show_all is among the names that changeParams receives.
            Dim p3(,) As String = changeParams(incoming_params_2, incoming_params_param_names_2)

            ' Same call with only two names and the original array, so show_all cannot be among
            ' the names here. The result feeds only the test data query.
            Dim incoming_params_3 As String(,) = changeParams(incoming_params, {"test_type_id", "belmemex_as_sect_id"})

            ' Each _clsDBTest call below adds its result to belmemex_test_ds. Later steps read
            ' those results back under the query's name as the table name.
            General.getQueryInfoFromXML("q_belmemex_test_event_num_data_tmp", level_2_qry_xml, qry_params)
            _clsDBTest.q_belmemex_test_event_num_data_tmp(s_conn, p3, qry_params, belmemex_test_ds)

            ' Reset so each lookup starts from Nothing, as the first one did.
            qry_params = Nothing
            General.getQueryInfoFromXML("q_belmemex_test_data_tmp", level_2_qry_xml, qry_params)
            _clsDBTest.q_belmemex_test_data_tmp(s_conn, incoming_params_3, qry_params, belmemex_test_ds)

            qry_params = Nothing
            General.getQueryInfoFromXML("q_belmemex_test_scalar_mloc_tmp", level_2_qry_xml, qry_params)
            ' Unlike the other queries, the scalar mloc query gets the extended array directly,
            ' show_all row included, without changeParams.
            _clsDBTest.q_belmemex_test_scalar_mloc_tmp(s_conn, incoming_params_2, qry_params, belmemex_test_ds)

            qry_params = Nothing
            General.getQueryInfoFromXML("q_belmemex_test_raw_mloc_tmp", level_2_qry_xml, qry_params)
            ' The raw mloc query gets the caller's original parameters unchanged.
            _clsDBTest.q_belmemex_test_raw_mloc_tmp(s_conn, incoming_params, qry_params, belmemex_test_ds)

            'Merge the test event template with the populated template.
            struct_ds = New BelmemexDataset
            ' Template files are read from the Req folder under _assemblyLocation, so they must be
            ' deployed beside the assembly.
            struct_ds.ReadXml(Path.Combine(_assemblyLocation, "Req", "TestEventNumDataTemplate.xml"))
            ' Drops the first row of the file's first table before merging, so that row never
            ' reaches the result. A file whose first table has no rows makes RemoveAt throw, which
            ' ends the whole build through the Catch.
            struct_ds.Tables(0).Rows.RemoveAt(0)
            ' The template table must be merged in before copySelectionToTable targets it by name,
            ' because Tables("belmemex_test_event_num_data") does not exist in the result until
            ' then.
            belmemex_test_template_ds.Merge(struct_ds)

            Dim channel_setup_ds As DataSet
            Dim channel_setup_params(,) As String

            ' Copies the event-number query rows into the template table that the previous Merge
            ' added.
            General.copySelectionToTable("", belmemex_test_ds.Tables("q_belmemex_test_event_num_data_tmp"), _
                                         belmemex_test_template_ds.Tables("belmemex_test_event_num_data"))

            'Create MEventNumData
            struct_ds = New BelmemexDataset
            struct_ds.ReadXml(Path.Combine(_assemblyLocation, "Req", "MEventNumDataTemplate.xml"))
            struct_ds.Tables(0).Rows.RemoveAt(0)
            ' Same load, trim and merge as above. This adds the mevent_num_data table that the
            ' next two copies write into.
            belmemex_test_template_ds.Merge(struct_ds)

            ' Rows with mim_tech_id '8' from the test data go to mevent_num_data. The next call
            ' adds scalar mloc rows matched on belmemex_mloc_id.
            General.copySelectionToTable("mim_tech_id='8'", belmemex_test_ds.Tables("q_belmemex_test_data_tmp"), _
                                         belmemex_test_template_ds.Tables("mevent_num_data"))
            General.copyToTableWhereColumnsMatch(New String() {"belmemex_mloc_id"}, _
                                                 belmemex_test_ds.Tables("q_belmemex_test_scalar_mloc_tmp"), _
                                                 belmemex_test_template_ds.Tables("mevent_num_data"))

            'Create BelmeMexSpRawData
            struct_ds = New BelmemexDataset
            struct_ds.ReadXml(Path.Combine(_assemblyLocation, "Req", "BelmeMexSpRawDataTemplate.xml"))
            struct_ds.Tables(0).Rows.RemoveAt(0)
            ' Adds belmemex_sp_raw_data the same way, before it is filled below.
            belmemex_test_template_ds.Merge(struct_ds)

            ' Rows with mim_tech_id '1' go to belmemex_sp_raw_data, the counterpart of the '8'
            ' split above. They are then matched against the raw mloc rows on belmemex_mloc_id.
            General.copySelectionToTable("mim_tech_id='1'", belmemex_test_ds.Tables("q_belmemex_test_data_tmp"), _
                                         belmemex_test_template_ds.Tables("belmemex_sp_raw_data"))
            General.copyToTableWhereColumnsMatch(New String() {"belmemex_mloc_id"}, _
                                                 belmemex_test_ds.Tables("q_belmemex_test_raw_mloc_tmp"), _
                                                 belmemex_test_template_ds.Tables("belmemex_sp_raw_data"))

            'Create MeasEvent
            struct_ds = New BelmemexDataset
            struct_ds.ReadXml(Path.Combine(_assemblyLocation, "Req", "MeasEventTemplate.xml"))
            struct_ds.Tables(0).Rows.RemoveAt(0)
            ' Adds the meas_event table that both following copies append to.
            belmemex_test_template_ds.Merge(struct_ds)

            ' meas_event takes '8' rows from the scalar mloc results and '1' rows from the raw
            ' mloc results, so one table mixes both sources.
            General.copySelectionToTable("mim_tech_id='8'", belmemex_test_ds.Tables("q_belmemex_test_scalar_mloc_tmp"), _
                                         belmemex_test_template_ds.Tables("meas_event"))
            General.copySelectionToTable("mim_tech_id='1'", belmemex_test_ds.Tables("q_belmemex_test_raw_mloc_tmp"), _
                                         belmemex_test_template_ds.Tables("meas_event"))

            ' The SPA peak and alarm tables appear in the result only when the raw mloc query
            ' returned rows. Otherwise the result has no such tables at all.
            If belmemex_test_ds.Tables("q_belmemex_test_raw_mloc_tmp").Rows.Count > 0 Then

                ' Rebuilt from incoming_params the same way as incoming_params_2, but the extra
                ' row is structure_only = "0" instead of show_all.
                Dim param_count As Integer = CInt(incoming_params.Length / 3)
                Dim incoming_params_4(param_count, 2) As String
                Array.Copy(incoming_params, incoming_params_4, incoming_params.Length)

                incoming_params_4(param_count, 0) = "structure_only"
                incoming_params_4(param_count, 1) = "0"
                incoming_params_4(param_count, 2) = "3"

                Dim spa_alarm_param_names() As String = {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", _
                                                         "test_type_id", "count_only"}
                ' The alarm name list stops at count_only. The peak list below also includes
                ' structure_only, so only the peak lookup can see the appended row.
                Dim spa_alarm_params(,) As String = changeParams(incoming_params_4, spa_alarm_param_names)

                Dim spa_peak_param_names() As String = {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", _
                                                        "test_type_id", "count_only", "structure_only"}
                Dim spa_peak_params(,) As String = changeParams(incoming_params_4, spa_peak_param_names)

                ' Merge copies the peak rows into the template first. Clearing lookup_ds
                ' afterwards therefore does not remove them from the result.
                Dim lookup_ds As DataSet = getListFromDBUsingLookupXML("getBelmeMexSpaPeak", connection_string, _
                                                                       spa_peak_params, level_2_qry_xml, row_count)
                belmemex_test_template_ds.Merge(lookup_ds)
                lookup_ds.Clear()

                lookup_ds = getListFromDBUsingLookupXML("getSpaAlarmReg", connection_string, _
                                                        spa_alarm_params, level_2_qry_xml, row_count)
                belmemex_test_template_ds.Merge(lookup_ds)

            End If

            ' The channel setup query uses its own one-row parameter array, structure_only = "1",
            ' not the caller's parameters.
            channel_setup_ds = New DataSet
            ' ReDim gives exactly one row of three cells, index (0, 0..2).
            ReDim channel_setup_params(0, 2)
            channel_setup_params(0, 0) = "structure_only"
            channel_setup_params(0, 1) = "1"
            channel_setup_params(0, 2) = "1"

            ' qry_params is not reset here, so getQueryInfoFromXML receives the value left by the
            ' raw mloc lookup.
            General.getQueryInfoFromXML("q_belmemex_test_event_channel_test_setup", level_2_qry_xml, qry_params)
            ' Runs through _clsDBEACQrys rather than _clsDBTest and fills the local
            ' channel_setup_ds, not belmemex_test_ds.
            _clsDBEACQrys.q_belmemex_test_event_channel_test_setup(s_conn, channel_setup_params, qry_params, channel_setup_ds)

            ' Removing and re-adding data_value replaces the queried column with an empty String
            ' column at the end of the table. Every row then holds DBNull there, and the query's
            ' type for that column is dropped.
            channel_setup_ds.Tables(0).Columns.Remove("data_value")
            channel_setup_ds.Tables(0).Columns.Add("data_value")
            ' The rename sets the table name under which Merge adds the table to the result.
            ' Without it, the merged table would keep the name the query gave it.
            channel_setup_ds.Tables(0).TableName = "belmemex_test_event_channel_test_setup"
            ' AcceptChanges marks the rows Unchanged. Merge keeps row states, so they arrive in
            ' the template as Unchanged rather than Added.
            channel_setup_ds.AcceptChanges()
            belmemex_test_template_ds.Merge(channel_setup_ds)

            ' Connections opened by initializeConnection are not closed anywhere in this method.
            Return belmemex_test_template_ds

        Catch ex As Exception

            ' The caller gets the original exception with Source overwritten. The name set here
            ' differs from this method's own name.
            ex.Source = "populateTestTemplateObject"
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Returns the count that q_belmemex_aa_by_asset returns. asset_list_dataset is passed through
    ''' as input to the query, and return_dataset receives the rows. Any exception leaves the
    ''' function's default result, 0.
    ''' </summary>
    Public Function getAssetAA(ByVal connection_string As String,
                               ByVal incoming_params(,) As Object,
                               ByVal level_2_qry_xml As Xml.XmlDocument,
                               ByRef asset_list_dataset As DataSet,
                               ByRef return_dataset As DataSet) As Int32

        Dim s_conn As SqlConnection
        Dim qry_params(,) As Object = Nothing

        Try

            ' The query definition is read before the connection is opened. A missing entry in
            ' level_2_qry_xml fails before any connection exists.
            General.getQueryInfoFromXML("q_belmemex_aa_by_asset", level_2_qry_xml, qry_params)
            s_conn = General.initializeConnection(connection_string)
            getAssetAA = _clsDBTest.q_belmemex_aa_by_asset(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' The result comes from the first call only. If the detail step afterwards throws, the already
    ''' assigned count is still returned.
    ''' </summary>
    Public Function getUserAAByTmpID(ByVal connection_string As String, _
                                     ByVal incoming_params(,) As Object, _
                                     ByVal level_2_qry_xml As Xml.XmlDocument, _
                                     ByRef user_g_aa_id_list_dataset As DataSet, _
                                     ByRef return_dataset As DataSet) As Int32
        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_aa_user_by_tmp_id", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            ' Fills return_dataset with the user rows for the temporary ID. The next step reads
            ' that same dataset.
            getUserAAByTmpID = _clsDBTest.q_belmemex_aa_user_by_tmp_id(s_conn, incoming_params, qry_params, _
                                                       user_g_aa_id_list_dataset, return_dataset)
            ' grp_columns comes from a different query entry than the first call. It is passed as
            ' the column grouping for the detail step.
            Dim grp_columns(,) As Object = Nothing
            General.getQueryInfoFromXML("q_belmemex_aa_mlocs_grp_by_asset_type", level_2_qry_xml, grp_columns)
            ' Adds details to return_dataset in place. Its return value is discarded.
            _clsDBTest.q_belmemex_aa_user_tmp_details(s_conn, grp_columns, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Delegates to _clsDBAsset with assets_list_dataset as input. It returns that call's count, or
    ''' 0 if anything throws.
    ''' </summary>
    Public Function getAssetLastTestDateByHealthLevel(ByVal connection_string As String, _
                                                      ByVal incoming_params(,) As Object, _
                                                      ByVal level_2_qry_xml As Xml.XmlDocument, _
                                                      ByRef assets_list_dataset As DataSet, _
                                                      ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_last_test_date_by_asset_health", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAssetLastTestDateByHealthLevel = _clsDBAsset.q_belmemex_last_test_date_by_asset_health(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Looks up the same query entry and makes the same call as getAssetLastTestDateByHealthLevel.
    ''' For the same arguments both give the same result.
    ''' </summary>
    Public Function getSegmentLastTestDateBySeverityRank(ByVal connection_string As String, _
                                                               ByVal incoming_params(,) As Object, _
                                                               ByVal level_2_qry_xml As Xml.XmlDocument, _
                                                               ByRef assets_list_dataset As DataSet, _
                                                               ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_last_test_date_by_asset_health", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getSegmentLastTestDateBySeverityRank = _clsDBAsset.q_belmemex_last_test_date_by_asset_health(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Same pattern through _clsDBMsgs. The trailing False is passed as a fixed argument, so
    ''' callers cannot change it.
    ''' </summary>
    Public Function getAssetLastMsgListByAssetList(ByVal connection_string As String, _
                                                   ByVal incoming_params(,) As Object, _
                                                   ByVal level_2_qry_xml As Xml.XmlDocument, _
                                                   ByRef assets_list_dataset As DataSet, _
                                                   ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_last_as_msg_list_by_asset", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAssetLastMsgListByAssetList = _clsDBMsgs.q_belmemex_last_as_msg_list_by_asset(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset, False)

        Catch ex As Exception

        End Try

    End Function

    Public Function getAssetMsgListByAssetList(ByVal connection_string As String, _
                                               ByVal incoming_params(,) As Object, _
                                               ByVal level_2_qry_xml As Xml.XmlDocument, _
                                               ByRef assets_list_dataset As DataSet, _
                                               ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            ' Uses the list query entry, unlike the last-message method above. It has the same two
            ' ByRef datasets.
            General.getQueryInfoFromXML("q_belmemex_as_msg_list_by_asset_list", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAssetMsgListByAssetList = _clsDBMsgs.q_belmemex_as_msg_list_by_asset_list(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Has no input list dataset. The helper fills only return_dataset and its count is returned,
    ''' or 0 on any exception.
    ''' </summary>
    Public Function getAsMsgListWithSgInfoBySg(ByVal connection_string As String, _
                                               ByVal incoming_params(,) As Object, _
                                               ByVal level_2_qry_xml As Xml.XmlDocument, _
                                               ByRef return_dataset As DataSet) As Int32
        'Referred to as a Vertical Query.
        'Asset and Segment Seq Msgs

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_as_msg_with_sg_info_list", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAsMsgListWithSgInfoBySg = _clsDBMsgs.q_belmemex_as_msg_with_sg_info_list(s_conn, incoming_params, qry_params, return_dataset)

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Identical to getAsMsgListWithSgInfoBySg. Whether rows are selected by segment or by asset
    ''' depends only on what incoming_params carries.
    ''' </summary>
    Public Function getAsMsgListWithSgInfoByAs(ByVal connection_string As String, _
                                               ByVal incoming_params(,) As Object, _
                                               ByVal level_2_qry_xml As Xml.XmlDocument, _
                                               ByRef return_dataset As DataSet) As Int32
        'Referred to as a Vertical Query.
        'Asset and Segment Seq Msgs

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_as_msg_with_sg_info_list", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAsMsgListWithSgInfoByAs = _clsDBMsgs.q_belmemex_as_msg_with_sg_info_list(s_conn, incoming_params, qry_params, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Unlike the other public methods, this returns the DataSet from q_belmemex_as_by_sg_list
    ''' rather than a count. return_ds is also passed to that call.
    ''' </summary>
    Public Function getAssetBySgList(ByVal connection_string As String, _
                                     ByVal incoming_params(,) As Object, _
                                     ByVal level_2_qry_xml As Xml.XmlDocument, _
                                     ByRef return_ds As DataSet) As DataSet
        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_as_by_sg_list", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAssetBySgList = _clsDBAsset.q_belmemex_as_by_sg_list(s_conn, incoming_params, qry_params, return_ds)
        Catch ex As Exception
            ' Callers must test for Nothing, because every failure ends here.
            getAssetBySgList = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the count from q_belmemex_sg_by_as_list and sets it to 0 explicitly when an
    ''' exception occurs.
    ''' </summary>
    Public Function getSegmentByAsList(ByVal connection_string As String, _
                                       ByVal incoming_params(,) As Object, _
                                       ByVal level_2_qry_xml As Xml.XmlDocument, _
                                       ByRef return_ds As DataSet) As Int32
        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_sg_by_as_list", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getSegmentByAsList = _clsDBSegment.q_belmemex_sg_by_as_list(s_conn, incoming_params, qry_params, return_ds)

        Catch ex As Exception
            getSegmentByAsList = 0
        End Try

    End Function


    ''' <summary>
    ''' Same query entry and helper as getSegmentLastHealthLevelChange. Asset or segment results
    ''' differ only through the parameters passed in.
    ''' </summary>
    Public Function getAssetLastHealthLevelChange(ByVal connection_string As String, _
                                                  ByVal incoming_params(,) As Object, _
                                                  ByVal level_2_qry_xml As Xml.XmlDocument, _
                                                  ByRef assets_list_dataset As DataSet, _
                                                  ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing
        Try

            General.getQueryInfoFromXML("q_belmemex_last_health_level_change", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getAssetLastHealthLevelChange = _clsDBAsset.q_belmemex_last_health_level_change(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    Public Function getSegmentLastHealthLevelChange(ByVal connection_string As String, _
                                                    ByVal incoming_params(,) As Object, _
                                                    ByVal level_2_qry_xml As Xml.XmlDocument, _
                                                    ByRef assets_list_dataset As DataSet, _
                                                    ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing
        Try

            General.getQueryInfoFromXML("q_belmemex_last_health_level_change", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getSegmentLastHealthLevelChange = _clsDBAsset.q_belmemex_last_health_level_change(s_conn, incoming_params, qry_params, _
                                                       assets_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Fetches the last test event per asset in asset_list_dataset into return_dataset and returns
    ''' the helper's count.
    ''' </summary>
    Public Function getLastBaselineTestEvent(ByVal connection_string As String, _
                                             ByVal incoming_params(,) As Object, _
                                             ByVal level_2_qry_xml As Xml.XmlDocument, _
                                             ByRef asset_list_dataset As DataSet, _
                                             ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_last_test_event", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getLastBaselineTestEvent = _clsDBTest.q_belmemex_last_test_event(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Also passes belmemex_mloc_type_id_dataset, so scalar data is selected by asset list and by
    ''' mloc type.
    ''' </summary>
    Public Function getReportTestScalarData(ByVal connection_string As String, _
                                            ByVal incoming_params(,) As Object, _
                                            ByVal level_2_qry_xml As Xml.XmlDocument, _
                                            ByRef asset_list_dataset As DataSet, _
                                            ByRef belmemex_mloc_type_id_dataset As DataSet, _
                                            ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_last_test_scalar_data", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getReportTestScalarData = _clsDBTest.q_belmemex_last_test_scalar_data(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, belmemex_mloc_type_id_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Same inputs as getReportTestScalarData, but runs the event-number query entry.
    ''' </summary>
    Public Function getReportTestEventNumData(ByVal connection_string As String, _
                                              ByVal incoming_params(,) As Object, _
                                              ByVal level_2_qry_xml As Xml.XmlDocument, _
                                              ByRef asset_list_dataset As DataSet, _
                                              ByRef belmemex_mloc_type_id_dataset As DataSet, _
                                              ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing
        Try

            General.getQueryInfoFromXML("q_belmemex_last_test_event_num_data", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getReportTestEventNumData = _clsDBTest.q_belmemex_last_test_event_num_data(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, belmemex_mloc_type_id_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the row count from the inventory query. Rows for asset types 4 and 8 have their
    ''' speed column blanked afterwards.
    ''' </summary>
    Public Function getReportAssetInventory(ByVal connection_string As String, _
                                            ByVal incoming_params(,) As Object, _
                                            ByVal level_2_qry_xml As Xml.XmlDocument, _
                                            ByRef asset_list_dataset As DataSet, _
                                            ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing
        ' Kept separate from the function result so the count is assigned only after the speed
        ' clean-up succeeds. If return_dataset has no table or no speed column, the function
        ' returns 0 even though the query ran.
        Dim return_count As Int32 = 0

        Try

            General.getQueryInfoFromXML("q_belmemex_asset_inventory", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            ' There was a time when it was decided to show rpm on a CL by using the speed field for CLs.
            ' Now, no longer show that on the Inventory Report.
            return_count = _clsDBAsset.q_belmemex_asset_inventory(s_conn, incoming_params, qry_params,
                                                              asset_list_dataset, return_dataset)
            Dim Return_Ds_DRs() As DataRow
            ' Select returns the matching rows of the first table. Changing Item on them writes
            ' straight into return_dataset, and the changes are left pending.
            Return_Ds_DRs = return_dataset.Tables(0).Select("belmemex_as_type_id=4 or belmemex_as_type_id=8")
            For Each drr As DataRow In Return_Ds_DRs
                drr.Item("speed") = DBNull.Value
            Next

            getReportAssetInventory = return_count

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Numeric asset data selected by asset list and nc_type_dataset. It returns the helper's
    ''' count, or 0 on an exception.
    ''' </summary>
    Public Function getReportAssetNumData(ByVal connection_string As String, _
                                          ByVal incoming_params(,) As Object, _
                                          ByVal level_2_qry_xml As Xml.XmlDocument, _
                                          ByRef asset_list_dataset As DataSet, _
                                          ByRef nc_type_dataset As DataSet, _
                                          ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing
        Try

            General.getQueryInfoFromXML("q_belmemex_as_asset_num_data", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getReportAssetNumData = _clsDBAsset.q_belmemex_as_asset_num_data(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, nc_type_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Character counterpart of getReportAssetNumData, with the same argument order and fallback.
    ''' </summary>
    Public Function getReportAssetChrData(ByVal connection_string As String, _
                                          ByVal incoming_params(,) As Object, _
                                          ByVal level_2_qry_xml As Xml.XmlDocument, _
                                          ByRef asset_list_dataset As DataSet, _
                                          ByRef nc_type_dataset As DataSet, _
                                          ByRef return_dataset As DataSet) As Int32

        Dim qry_params(,) As Object = Nothing

        Try

            General.getQueryInfoFromXML("q_belmemex_as_asset_chr_data", level_2_qry_xml, qry_params)
            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            getReportAssetChrData = _clsDBAsset.q_belmemex_as_asset_chr_data(s_conn, incoming_params, qry_params, _
                                                       asset_list_dataset, nc_type_dataset, return_dataset)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Chooses between two query entries depending on whether any parameter row is get_agent_rights
    ''' = "1". It then narrows the parameters to three names and returns the count from
    ''' q_belmemex_agent_group_list.
    ''' </summary>
    Public Function getAgentGroupListByList(ByVal connection_string As String, _
                                            ByVal incoming_params(,) As Object, _
                                            ByVal level_2_qry_xml As Xml.XmlDocument, _
                                            ByRef return_dataset As DataSet) As Int32


        Dim qry_params(,) As Object = Nothing
        Dim user_has_rights As Boolean = False

        Try

            ' The array is used only as a loop bound over the parameter rows. For 3 rows, Length 9
            ' gives 9/3 - 1 = 2, so j runs 0 to 2. With no rows, the bound is -1 and the loop does
            ' not run.
            Dim agent_group_ids(CInt(incoming_params.Length / 3 - 1)) As String
            For j As Integer = 0 To agent_group_ids.Length - 1
                ' Any row with this name and value "1" sets the flag, and no row clears it, so the
                ' flag does not depend on row order.
                If incoming_params(j, 0) = "get_agent_rights" _
                And incoming_params(j, 1) = "1" Then
                    user_has_rights = True
                End If
            Next


            ' The query name read from the XML, and so the SQL that runs, depends on
            ' user_has_rights. Both branches then call the same q_belmemex_agent_group_list method.
            If user_has_rights = True Then
                General.getQueryInfoFromXML("q_belmemex_agent_group_list", _
                                            level_2_qry_xml, qry_params)
            Else
                General.getQueryInfoFromXML("q_belmemex_agent_group_list_no_rights", _
                                            level_2_qry_xml, qry_params)
            End If

            ' CType on an array succeeds only when incoming_params is really a String(,) at
            ' runtime. Otherwise the cast throws, which ends in the empty Catch and a result of 0.
            Dim incoming_params_3 As String(,) = changeParams(CType(incoming_params, String(,)), _
                                                              {"agent_group_id_list", _
                                                               "structure_only", _
                                                               "count_only"})

            Dim s_conn As SqlConnection = General.initializeConnection(connection_string)

            ' Both rights branches call the same helper. Only the query definition loaded above
            ' differs between them.
            getAgentGroupListByList = _clsDBAgent.q_belmemex_agent_group_list(s_conn, incoming_params_3, qry_params, return_dataset)

        Catch ex As Exception

        End Try

    End Function

End Class
End Namespace
