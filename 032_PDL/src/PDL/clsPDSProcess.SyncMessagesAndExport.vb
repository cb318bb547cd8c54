' Loads message, schedule, audit and test data from SQL Server into DataSets for synchronisation
' and export, and offers two table utilities. Most methods follow one pattern. They open a
' connection with General.initializeConnection and read a query's settings by name from
' level_2_qry_xml with General.getQueryInfoFromXML. They then run the matching method on
' _clsDBMsgs, _clsDBSchedule or _clsDBTest into a scratch dataset, merge that into the result, and
' clear the scratch before the next query. Connections are closed in Finally blocks. Most failures
' are rethrown, while clearTables and getTableLastGMTUpdateTime report failure through their
' return value.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Xml
Imports System
Imports System.Text.RegularExpressions
Imports belmemex.util
Namespace PDL
Partial Public Class clsPDSProcess
#Region " private Helper Functions"

    ''' <summary>
    ''' Runs one query, with settings read under the name q_belmemex_asset_sync_msg_list, through
    ''' _clsDBMsgs.q_belmemex_asset_schedule_msg_list and returns its tables in a new dataset.
    ''' </summary>
    Protected Function getAssetSceduleMessageIDList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim asset_sync_dataset As New BelmemexDataset
        Dim qry_dataset As New BelmemexDataset
        Dim qry_info(,) As Object = Nothing
        Dim db_conn As New SqlConnection
        Try
            ' This replaces the unopened SqlConnection created above; if initialization throws,
            ' the Finally block closes that unopened instance, which SqlConnection permits.
            db_conn = General.initializeConnection(connection_string)
            Call General.getQueryInfoFromXML("q_belmemex_asset_sync_msg_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_asset_schedule_msg_list(db_conn, incoming_params, qry_info, qry_dataset)
            ' Merge copies the rows into the result, so clearing the scratch dataset next leaves
            ' the returned data intact.
            asset_sync_dataset.Merge(qry_dataset)
            qry_dataset.Clear()


            Return asset_sync_dataset
        Catch ex As Exception
            ' The original exception stays reachable as InnerException, while callers see the
            ' fixed message and Source label.
            Dim ex2 As New Exception("Error getting asset msg list", ex)
            ex2.Source = "PDS::getAssetSceduleMessageIDList"
            Throw ex2
        Finally
            If db_conn IsNot Nothing Then db_conn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Builds one combined list: the schedule message rows come first, then the audit rows are
    ''' appended into the same first table, so callers get a single table instead of two.
    ''' </summary>
    Protected Function getAsSceduleAndAuditMessageIDList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim sched_audit_list_dataset As New BelmemexDataset 'dataset to return
        Dim qry_dataset As New BelmemexDataset
        Dim qry_info(,) As Object = Nothing
        Dim db_conn As New SqlConnection

        Try
            db_conn = General.initializeConnection(connection_string)
            Call General.getQueryInfoFromXML("q_belmemex_as_sched_msg_list", level_2_qry_xml, qry_info)
            _clsDBSchedule.q_belmemex_as_sched_msg_list(db_conn, incoming_params, qry_info, qry_dataset)
            sched_audit_list_dataset.Merge(qry_dataset)
            qry_dataset.Clear()
            '-----------------------------------------------
            Call General.getQueryInfoFromXML("q_belmemex_as_sched_audit_msg_list", level_2_qry_xml, qry_info)
            _clsDBSchedule.q_belmemex_as_sched_audit_msg_list(db_conn, incoming_params, qry_info, qry_dataset)

            Dim iRow As Integer
            Dim iCol As Integer
            Dim sColName As String
            Dim newAuditRow As DataRow
            ' Audit rows are copied column by column by name, so every audit column must also
            ' exist in table 0 of the result; a missing name makes DataRow.Item throw, and the
            ' error is wrapped below. Example: two audit rows with columns A and B add two rows to
            ' table 0, with its other columns left at their defaults.
            For iRow = 0 To qry_dataset.Tables("q_belmemex_as_sched_audit_msg_list").Rows.Count - 1
                Dim audRow As DataRow = qry_dataset.Tables("q_belmemex_as_sched_audit_msg_list").Rows(iRow)
                ' Tables(0) is the schedule list merged above; if that query produced no table,
                ' this index throws.
                newAuditRow = sched_audit_list_dataset.Tables(0).NewRow()
                For iCol = 0 To qry_dataset.Tables("q_belmemex_as_sched_audit_msg_list").Columns.Count - 1
                    sColName = qry_dataset.Tables("q_belmemex_as_sched_audit_msg_list").Columns(iCol).ColumnName

                    newAuditRow.Item(sColName) = audRow.Item(sColName)
                Next
                sched_audit_list_dataset.Tables(0).Rows.Add(newAuditRow)
                audRow = Nothing
            Next

            qry_dataset.Clear()
            '----------------------------------------------------
            Return sched_audit_list_dataset
        Catch ex As Exception
            Dim ex2 As New Exception("Error getting asset msg list", ex)
            ex2.Source = "PDS::getAssetSceduleMessageIDList"
            Throw ex2
        Finally
            If db_conn IsNot Nothing Then db_conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns schedule rows and audit rows as two separate tables, as_schedule and
    ''' as_schedule_audit, rather than one merged list.
    ''' </summary>
    Protected Function getAsScheduleAndAuditDataset(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim sched_audit_dataset As New BelmemexDataset 'dataset to return
        Dim qry_dataset As New BelmemexDataset
        Dim qry_info(,) As Object = Nothing
        Dim db_conn As New SqlConnection
        Dim includeImage As Boolean = False
        Try
            db_conn = General.initializeConnection(connection_string)
            ' Scans the name column case-insensitively for include_image and stops at the first
            ' match. Only the value 1 selects the query with images, so a missing entry, 0 or any
            ' other text selects the query without them.
            For i = 0 To incoming_params.GetLength(0) - 1
                If incoming_params(i, 0).ToLower = "include_image" Then
                    If incoming_params(i, 1).ToLower = "1" Then
                        includeImage = True
                    End If
                    Exit For
                End If
            Next
            If includeImage Then
                Call General.getQueryInfoFromXML("q_belmemex_as_schedule_table", level_2_qry_xml, qry_info)
            Else
                Call General.getQueryInfoFromXML("q_belmemex_as_schedule_table_without_image", level_2_qry_xml, qry_info)
            End If

            ' Both branches run the same _clsDBSchedule method; only the query settings loaded
            ' above differ.
            _clsDBSchedule.q_belmemex_as_sched_msg_list(db_conn, incoming_params, qry_info, qry_dataset)
            ' Renaming gives the result a fixed table name regardless of the name the query method
            ' assigns.
            qry_dataset.Tables(0).TableName = "as_schedule"
            sched_audit_dataset.Merge(qry_dataset)
            ' Reset drops the tables, not just their rows, so after the next query Tables(0) is
            ' the audit result rather than the emptied as_schedule table; with Clear the rename
            ' below would hit the wrong table.
            qry_dataset.Reset()
            '-----------------------------------------------
            Call General.getQueryInfoFromXML("q_belmemex_as_schedule_audit_table", level_2_qry_xml, qry_info)
            _clsDBSchedule.q_belmemex_as_sched_audit_msg_list(db_conn, incoming_params, qry_info, qry_dataset)
            qry_dataset.Tables(0).TableName = "as_schedule_audit"
            sched_audit_dataset.Merge(qry_dataset)
            qry_dataset.Clear()
            '----------------------------------------------------
            Return sched_audit_dataset
        Catch ex As Exception
            Dim ex2 As New Exception("Error getting asset sched msg list", ex)
            ex2.Source = "PDS::getAsScheduleAndAuditDataset"
            Throw ex2
        Finally
            If db_conn IsNot Nothing Then db_conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fetches the full message data for every msg_UUID in table 0 of messsage_id_dataset. It runs
    ''' four queries in turn and merges each result into one dataset: asset messages, messages,
    ''' numeric data and character data.
    ''' </summary>
    Public Function getMessageDatasetByMsgList(ByVal connection_string As String, ByVal messsage_id_dataset As DataSet, ByVal level_2_qry_xml As XmlDocument) As DataSet
        Dim amDataset As New BelmemexDataset 'dataset to return
        Dim qry_dataset As New BelmemexDataset
        Dim qry_info(,) As Object = Nothing
        Dim db_conn As New SqlConnection
        Dim emptyParams(,) As String = {}
        Try
            ' Each parameter array has one row per UUID and three columns: name, value and 200.
            ' For three input rows both arrays are 3 by 3 (upper bounds 2 and 2); with no rows the
            ' first dimension is empty and the loop does nothing.
            Dim uuid_params(messsage_id_dataset.Tables(0).Rows.Count - 1, 2) As String
            Dim uuid_params_asm As String(,) = New String(messsage_id_dataset.Tables(0).Rows.Count - 1, 2) {}
            For i = 0 To messsage_id_dataset.Tables(0).Rows.Count - 1
                Dim uuid_val As String = messsage_id_dataset.Tables(0).Rows(i).Item("msg_UUID").ToString
                uuid_params(i, 0) = "uuid"
                uuid_params(i, 1) = uuid_val
                ' Option Strict Off lets the integer 200 be stored into the String array as the
                ' text 200.
                uuid_params(i, 2) = 200

                uuid_params_asm(i, 0) = "msg_UUID"
                uuid_params_asm(i, 1) = uuid_val
                uuid_params_asm(i, 2) = 200
            Next

            db_conn = General.initializeConnection(connection_string)

            Call General.getQueryInfoFromXML("q_belmemex_datasync_asset_msg_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_asset_msg_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_list", level_2_qry_xml, qry_info)
            ' Only this query takes the array whose parameter is named uuid; the other three take
            ' the msg_UUID array, and the two arrays differ only in that name.
            _clsDBMsgs.q_belmemex_datasync_msg_list(db_conn, uuid_params, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_num_data_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_msg_num_data_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_chr_data_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_msg_chr_data_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Return amDataset
        Catch ex As Exception
            Dim ex2 As New Exception("Error getting asset_msg_dataset list", ex)
            ex2.Source = "PDS::getMessageDatasetByMsgList"
            Throw ex2
        Finally
            If db_conn IsNot Nothing Then db_conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Same flow as getMessageDatasetByMsgList, except the first query loads schedule messages
    ''' through _clsDBSchedule and the messages query gets its parameter named UUID in upper case.
    ''' </summary>
    Public Function getScheduleMessageDatasetByMsgList(ByVal connection_string As String, ByVal messsage_id_dataset As DataSet, ByVal level_2_qry_xml As XmlDocument) As DataSet
        Dim amDataset As New BelmemexDataset 'dataset to return
        Dim qry_dataset As New BelmemexDataset
        Dim qry_info(,) As Object = Nothing
        Dim db_conn As New SqlConnection
        Dim emptyParams(,) As String = {}
        Try
            Dim uuid_params(messsage_id_dataset.Tables(0).Rows.Count - 1, 2) As String
            Dim uuid_params_asm As String(,) = New String(messsage_id_dataset.Tables(0).Rows.Count - 1, 2) {}
            For i = 0 To messsage_id_dataset.Tables(0).Rows.Count - 1
                uuid_params(i, 0) = "UUID"
                uuid_params(i, 1) = messsage_id_dataset.Tables(0).Rows(i).Item("msg_UUID").ToString
                uuid_params(i, 2) = 200


                uuid_params_asm(i, 0) = "msg_UUID"
                uuid_params_asm(i, 1) = messsage_id_dataset.Tables(0).Rows(i).Item("msg_UUID").ToString
                uuid_params_asm(i, 2) = 200

            Next

            db_conn = General.initializeConnection(connection_string)

            ' The schedule rows use the query info of q_belmemex_as_schedule_table.
            Call General.getQueryInfoFromXML("q_belmemex_as_schedule_table", level_2_qry_xml, qry_info)
            _clsDBSchedule.q_belmemex_datasync_as_schedule_msg_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_msg_list(db_conn, uuid_params, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_num_data_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_msg_num_data_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Call General.getQueryInfoFromXML("q_belmemex_datasync_msg_chr_data_list", level_2_qry_xml, qry_info)
            _clsDBMsgs.q_belmemex_datasync_msg_chr_data_list(db_conn, uuid_params_asm, qry_info, qry_dataset)
            amDataset.Merge(qry_dataset)
            qry_dataset.Clear()

            Return amDataset
        Catch ex As Exception
            Dim ex2 As New Exception("Error getting asset_msg_dataset list", ex)
            ex2.Source = "PDS::getMessageDatasetByMsgList"
            Throw ex2
        Finally
            If db_conn IsNot Nothing Then db_conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Delegates to getListFromDBUsingLookupXML under the lookup name getSpaAlarmRegTableByAssetID
    ''' and renames the returned dataset to spa_alarm_reg.
    ''' </summary>
    Private Function getSpaAlarmRegTableByAssetID(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dataset_to_get_list As New DataSet
        Dim connection_object As New SqlConnection
        Try
            dataset_to_get_list = getListFromDBUsingLookupXML("getSpaAlarmRegTableByAssetID", connection_string, incoming_params, level_2_qry_xml, row_count)
            dataset_to_get_list.DataSetName = "spa_alarm_reg"

            Return dataset_to_get_list
        Catch ex As Exception
            ' The original exception is rethrown with its Source replaced by the method name.
            ex.Source = "getSpaAlarmRegTableByAssetID"
            Throw ex
        Finally
            connection_object.Close()
            connection_object = Nothing
            ' Return has already captured the dataset reference, so setting the local to Nothing
            ' here does not change what the caller receives.
            dataset_to_get_list = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same as getSpaAlarmRegTableByAssetID, but keeps whatever dataset name the lookup gives.
    ''' </summary>
    Private Function getBelmeMexSpaPeakTable(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dataset_to_get_list As New DataSet
        Dim connection_object As New SqlConnection
        Try
            dataset_to_get_list = getListFromDBUsingLookupXML("getBelmeMexSpaPeakTable", connection_string, incoming_params, level_2_qry_xml, row_count)


            Return dataset_to_get_list
        Catch ex As Exception
            ex.Source = "getBelmeMexSpaPeakTable"
            Throw ex
        Finally
            connection_object.Close()
            connection_object = Nothing
            dataset_to_get_list = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the belmemex_test_package dataset for export. It gathers test events, their numeric
    ''' data, raw data, channel setups and spa peaks, then each measurement location's events and
    ''' numeric data. Most tables are filled the same way: query into temp_dataset, rename the
    ''' table, add an empty clone to the package and import only the rows matching endstr.
    ''' </summary>
    Protected Function getTestExportDataSet(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim testpackageDataset As New DataSet("belmemex_test_package")
        Dim temp_dataset As DataSet
        Dim tableName As String = ""
        Dim queryinfo(,) As Object = Nothing
        Dim dbConnection As SqlConnection
        Dim paramsNames() As String
        Dim dbCnn As New SqlConnection

        ' incoming_params is read as rows of three columns, so Length / 3 is the row count; for 8
        ' parameters, 24 elements give upper bound 7. paramsNames then lets Array.IndexOf find a
        ' parameter's row by name.
        ReDim paramsNames(incoming_params.Length / 3 - 1)
        For i = 0 To paramsNames.Length - 1
            paramsNames(i) = incoming_params(i, 0)
        Next
        ' gmt_last_updated and pending_only must be present. A missing name gives index -1, and
        ' the array access throws outside the Try block.
        Dim lastGMTUpdated As String = incoming_params(Array.IndexOf(paramsNames, "gmt_last_updated"), 1)
        Dim endstr As String = ""
        ' Option Strict Off converts the text to Boolean, so values such as True or 1 turn it on;
        ' text that is neither a Boolean nor a number throws.
        Dim pendingOnly As Boolean = incoming_params(Array.IndexOf(paramsNames, "pending_only"), 1)

        ' The export queries below receive params, built by changeParams from this list of names;
        ' the measurement-location calls later still read incoming_params directly.
        Dim params(,) As String = changeParams(incoming_params, {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "count_only"})

        ' One row filter is chosen here and applied to every table: pending rows only when
        ' pending_only is true, else rows updated after gmt_last_updated, else no filter, since
        ' Select with an empty expression returns all rows. Quotes in the timestamp are doubled so
        ' a value containing a quote stays a single string literal.
        If pendingOnly Then
            endstr = "lc_ispending IN (1,2,3)"
        ElseIf lastGMTUpdated.Length <> 0 Then
            endstr = "gmt_last_updated > '" + lastGMTUpdated.Replace("'", "''") + "'"

        End If

        Try
            tableName = "belmemex_test_event"
            temp_dataset = getListFromDBUsingLookupXML("getBelmeMexTestEventExportByAsset", connection_string, params, level_2_qry_xml, row_count)
            ' The rename must come before Clone, because the clone keeps the table name and the
            ' import loop finds the package table by tableName.
            temp_dataset.Tables("q_belmemex_test_event_export_table_by_asset").TableName = tableName
            testpackageDataset.Tables.Add(temp_dataset.Tables(tableName).Clone)
            ' Select evaluates endstr against this table, so when a filter is set each exported
            ' table needs the column it names, lc_ispending or gmt_last_updated.
            Dim selectedrows() As DataRow = temp_dataset.Tables(tableName).Select(endstr)
            For Each row As DataRow In selectedrows
                testpackageDataset.Tables(tableName).ImportRow(row)
            Next

            tableName = "belmemex_test_event_num_data"
            temp_dataset = getListFromDBUsingLookupXML("getBelmeMexTestEventNumDataExportTableByAsset", connection_string, params, level_2_qry_xml, row_count)
            temp_dataset.Tables("q_belmemex_test_event_num_data_export_table_by_asset").TableName = tableName
            testpackageDataset.Tables.Add(temp_dataset.Tables(tableName).Clone)
            Dim selectedrows2() As DataRow = temp_dataset.Tables(tableName).Select(endstr)
            For Each row As DataRow In selectedrows2
                testpackageDataset.Tables(tableName).ImportRow(row)
            Next

            ' The connection is opened only here, for the raw data and spa peak queries that go
            ' directly through _clsDBTest; the lookup-based queries take connection_string
            ' instead.
            dbCnn = General.initializeConnection(connection_string)
            tableName = "belmemex_sp_raw_data"
            Call General.getQueryInfoFromXML("q_belmemex_test_raw_data_export_table_by_asset", level_2_qry_xml, queryinfo)
            Call _clsDBTest.q_belmemex_test_raw_data(dbCnn, params, queryinfo, temp_dataset)
            temp_dataset.Tables("q_belmemex_test_raw_data").TableName = tableName
            ' When the raw data table is not valid, the package has no belmemex_sp_raw_data table
            ' at all.
            If General.isValidDatatable(temp_dataset.Tables(tableName)) Then
                ' The raw_data column is converted from binary to Base64 text before the rows are
                ' copied into the package.
                General.convertBinarytoBase64(temp_dataset, "raw_data")
                testpackageDataset.Tables.Add(temp_dataset.Tables(tableName).Clone)
                Dim selectedrows3() As DataRow = temp_dataset.Tables(tableName).Select(endstr)
                For Each row As DataRow In selectedrows3
                    testpackageDataset.Tables(tableName).ImportRow(row)
                Next
            End If


            ' Only the first test event row is checked. When its raw_data_file_location is
            ' non-empty, loadRawDataFromFile is given that path, the package, and the
            ' belmemex_sp_raw_data table and raw_data column names.
            If (testpackageDataset.Tables("belmemex_test_event").Rows.Count > 0) Then
                If testpackageDataset.Tables("belmemex_test_event").Columns.Contains("raw_data_file_location") AndAlso
                            testpackageDataset.Tables("belmemex_test_event").Rows(0).Item("raw_data_file_location") IsNot DBNull.Value AndAlso
                            testpackageDataset.Tables("belmemex_test_event").Rows(0).Item("raw_data_file_location").ToString.Length > 0 Then
                    loadRawDataFromFile(testpackageDataset.Tables("belmemex_test_event").Rows(0).Item("raw_data_file_location").ToString, testpackageDataset, "belmemex_sp_raw_data", "raw_data")
                End If

            End If


            tableName = "belmemex_test_event_channel_test_setup"
            temp_dataset = getListFromDBUsingLookupXML("getBelmeMexTestEventChannelTestSetup", connection_string, params, level_2_qry_xml, row_count)
            temp_dataset.Tables("q_belmemex_test_event_channel_test_setup").TableName = tableName
            testpackageDataset.Tables.Add(temp_dataset.Tables(tableName).Clone)
            Dim selectedrows5() As DataRow = temp_dataset.Tables(tableName).Select(endstr)
            For Each row As DataRow In selectedrows5
                testpackageDataset.Tables(tableName).ImportRow(row)
            Next

            'BelmeMex_spa_peak
            tableName = "BelmeMex_spa_peak"
            Call General.getQueryInfoFromXML("q_belmemex_spa_peak_export_table_by_asset", level_2_qry_xml, queryinfo)
            ' Reuses dbCnn, opened above for the raw data query.
            Call _clsDBTest.q_belmemex_spa_peak(dbCnn, params, queryinfo, temp_dataset)
            Dim spa_peakdt As DataTable = temp_dataset.Tables("q_belmemex_spa_peak")
            spa_peakdt.TableName = tableName
            testpackageDataset.Tables.Add(spa_peakdt.Clone)
            Dim selectedrows7() As DataRow = spa_peakdt.Select(endstr)
            For Each row As DataRow In selectedrows7
                testpackageDataset.Tables(tableName).ImportRow(row)
            Next

            ' The measurement-location lookup needs asset_org_site, asset_UUID, belmemex_as_sect_id
            ' and test_type_id in incoming_params.
            Dim meas_locationds As DataSet = getMeasLocs(connection_string,
                                                     incoming_params(Array.IndexOf(paramsNames, "asset_org_site"), 1),
                                                     incoming_params(Array.IndexOf(paramsNames, "asset_UUID"), 1),
                                                     incoming_params(Array.IndexOf(paramsNames, "belmemex_as_sect_id"), 1),
                                                     incoming_params(Array.IndexOf(paramsNames, "test_type_id"), 1))

            ' Each measurement location found gets its events and event numeric data, bounded by
            ' min_gmt_event and lastGMTUpdated, merged into the package. Merge joins tables of the
            ' same name, so rows from later locations land in tables added for earlier ones.
            If General.isValidDataset(meas_locationds) Then
                If General.isValidDatatable(meas_locationds.Tables(0)) Then
                    For Each row As DataRow In meas_locationds.Tables(0).Rows
                        Dim measlocationds2 As DataSet = getMeasEvent(connection_string,
                                                     row("meas_loc_site"),
                                                     row("meas_loc_UUID").ToString,
                                                     incoming_params(Array.IndexOf(paramsNames, "min_gmt_event"), 1),
                                                     lastGMTUpdated)
                        If General.isValidDataset(measlocationds2) Then
                            testpackageDataset.Merge(measlocationds2)
                        End If
                        Dim measlocationds2a As DataSet = getMeventNumData(connection_string,
                                                          row("meas_loc_site"),
                                                          row("meas_loc_UUID").ToString,
                                                          incoming_params(Array.IndexOf(paramsNames, "min_gmt_event"), 1),
                                                          lastGMTUpdated)
                        If General.isValidDataset(measlocationds2a) Then
                            testpackageDataset.Merge(measlocationds2a)
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown without a wrapper or a Source label, unlike the message-list
            ' methods.
            Throw ex
        Finally
            ' dbCnn starts as an unopened SqlConnection, so this Close is harmless when the
            ' failure came before the connection was opened.
            If dbCnn IsNot Nothing Then dbCnn.Close()
        End Try

        Return testpackageDataset


    End Function
#End Region

#Region "Public Interface"

    ''' <summary>
    ''' Empties each table in the semicolon-separated list, in order, over one connection; for
    ''' example, a;b clears a and then b. Any exception stops the loop, leaves earlier tables
    ''' cleared and sets the result to False. Nothing is thrown to the caller.
    ''' </summary>
    Public Function clearTables(ByVal connection_string As String, ByVal table_names As String) As Boolean
        Dim dbConnection As New SqlConnection
        Dim i As Integer
        clearTables = True
        Dim arrTableNames() As String = table_names.Split(";")

        Try
            dbConnection = General.initializeConnection(connection_string)
            For i = 0 To arrTableNames.Length - 1
                Call _clsDBGlobals.ClearTable(dbConnection, arrTableNames(i))
            Next

        Catch ex As Exception

            clearTables = False
        Finally
            If dbConnection IsNot Nothing Then dbConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns a dataset holding MAX(gmt_last_updated) for the named table. It returns Nothing when
    ''' anything fails, including a name rejected by the check below, so the caller never sees an
    ''' exception.
    ''' </summary>
    Public Function getTableLastGMTUpdateTime(ByVal connection_string As String, ByVal table_name As String) As DataSet
        Dim dbConnection As New SqlConnection
        Dim query_string As String
        Dim retDS As New DataSet
        Try
            dbConnection = General.initializeConnection(connection_string)
            ' Only word characters, dots and brackets are allowed, for example
            ' "dbo.[belmemex_test_event]". This check must stay before the concatenation below.
            If Not Regex.IsMatch(table_name, "^[\w\.\[\]]+$") Then
                ' A name containing a space, quote or semicolon fails the pattern, so only plain
                ' identifiers reach the SQL text.
                Throw New ArgumentException("Invalid table name")
            End If
            query_string = "select MAX(gmt_last_updated) from " & table_name

            Call _clsDBGlobals.RunSelectQuery(dbConnection, query_string, table_name, retDS)

        Catch ex As Exception
            retDS = Nothing
        Finally
            If dbConnection IsNot Nothing Then dbConnection.Close()
        End Try
        Return retDS
    End Function

#End Region


End Class

End Namespace
