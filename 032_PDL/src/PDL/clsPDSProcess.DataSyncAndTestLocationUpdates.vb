' Reads asset test-event data for synchronisation and writes synchronised test-location, spectral
' alarm and agent seat rows back to SQL Server. The read methods look up a named query definition
' in the level-2 query XML with getQueryInfoFromXML, hand it to a _clsDBTest query method, and
' return the DataSet with the row count passed back by reference. The write methods take a
' connection from initializeConnection, begin a transaction, fill a DataTable through a
' parameterised SqlDataAdapter, and edit, add or delete rows in memory. SqlCommandBuilder then
' generates the write commands, which are enlisted in the same transaction and committed together.
' On error they roll back and rethrow, and every method closes its connection in Finally.
Imports System.Xml
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess

    ''' <summary>
    ''' Runs the asset's test-event query and adds a get_raw_data column to the result. For each
    ''' section and test type of the asset, it marks which events should carry raw data, newest
    ''' first. In baseline-only mode it also removes every matching event except the newest one and,
    ''' when the newest is not a baseline, the next baseline found.
    ''' </summary>
    Private Function getTestEventsByAssetForWSDataSync(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        'indicate source location
        Dim lcl_dataset As New DataSet
        Dim lcl_connection As New SqlClient.SqlConnection
        Dim query_list(,) As Object = Nothing
        ' Set only when BASELINE_ONLY carries a value equal to 1; it switches the per-type loop
        ' below from marking rows to pruning rows.
        Dim is_baseline_only_flag As Boolean = False
        Dim is_get_raw_data_flag As Boolean = False
        Dim asset_UUID As String = ""

        Try
            '### get info from the xml file based on function name:
            For i = 0 To UBound(incoming_params)
                Select Case UCase(RTrim(incoming_params(i, 0)))
                    Case "BASELINE_ONLY"
                        ' An empty value leaves the flag off, and a non-numeric value makes CDbl
                        ' throw into the Catch below. Arrays are references even when passed
                        ' ByVal, so writing 0 back changes the caller's array as well as the
                        ' parameters sent to the query below.
                        If incoming_params(i, 1) <> "" Then
                            If CDbl(incoming_params(i, 1)) = 1 Then
                                'turn off raw data update when retrieving baseline only TE
                                incoming_params(i, 1) = 0
                                is_baseline_only_flag = True
                            End If
                        End If
                    Case "ASSET_UUID"
                        asset_UUID = incoming_params(i, 1)
                    Case "GET_TEST_EVENT_RAW_DATA"
                        ' CBool accepts "True"/"False" or numeric text. An empty or other value
                        ' throws and is rethrown tagged with this method's name.
                        is_get_raw_data_flag = CBool(incoming_params(i, 1))
                End Select
            Next

            lcl_connection = initializeConnection(connection_string)
            ' When the query definition is absent, no query runs: the returned DataSet has no
            ' tables and row_count keeps the value the caller passed in.
            If getQueryInfoFromXML("q_belmemex_test_event_by_asset_for_datasync", level_2_qry_xml, query_list) Then
                _clsDBTest.q_belmemex_test_event_by_asset_for_datasync(lcl_connection, incoming_params, query_list, BELMEMEX_DatabaseType.SQL_Server, lcl_dataset)

                ' Columns.Add with only a name creates a String column, so flags are stored as "1"
                ' or "0". Events that match no test type keep a null value here.
                lcl_dataset.Tables(0).Columns.Add("get_raw_data")
                'update raw data for test events
                Dim lcl_data_set2 As New DataSet
                Dim xpath_logic As String
                Dim dynamic_sql, test_type_id As String
                Dim query_list2(,) As Object = Nothing
                Dim incoming_params2(0, 2) As String

                ' A one-row parameter array for the test-type query. If the incoming parameters
                ' had no ASSET_UUID, the UUID is the empty string.
                incoming_params2(0, 0) = "ASSET_UUID"
                incoming_params2(0, 1) = asset_UUID
                incoming_params2(0, 2) = "200"

                If getQueryInfoFromXML("q_belmemex_test_type_by_asset_id", level_2_qry_xml, query_list2) Then
                    _clsDBTest.q_belmemex_test_type_by_asset_uuid(lcl_connection, incoming_params2, query_list2, lcl_data_set2)
                    ' Each row is one combination of section and test type that exists for the
                    ' asset.
                    For Each row As DataRow In lcl_data_set2.Tables(0).Rows
                        Dim baseline_flag As Boolean = False
                        test_type_id = CStr(row("test_type_id"))

                        ' Despite its name, this is a DataTable.Select filter expression, not
                        ' XPath. For section 3 and test type 7 it reads "(belmemex_as_sect_id = 3)
                        ' AND (test_type_id = 7)".
                        xpath_logic = "(belmemex_as_sect_id = " & row("belmemex_as_sect_id") & ")" & " AND (test_type_id = " & row("test_type_id") & ")"

                        Dim matching_test_event_array() As DataRow
                        ' Sorting by gmt_event descending puts the most recent event at index 0,
                        ' which both branches below rely on.
                        matching_test_event_array = lcl_dataset.Tables(0).Select(xpath_logic, "gmt_event DESC")
                        ' Example with baseline flags, newest to oldest, of 0,0,1,1: index 0 is
                        ' kept with raw data and baseline_flag becomes True. Index 1 is removed,
                        ' index 2 is kept with raw data and clears the flag, and index 3 is
                        ' removed. If the newest event is itself a baseline, every older match is
                        ' removed.
                        If is_baseline_only_flag Then
                            If matching_test_event_array.Length > 0 Then
                                matching_test_event_array(0)("get_raw_data") = "1"
                                If matching_test_event_array(0)("baseline") = "0" Then baseline_flag = True
                                If matching_test_event_array.Length > 1 Then
                                    For x = 1 To matching_test_event_array.Length - 1
                                        Dim delete_row_flag As Boolean = True
                                        If matching_test_event_array(x)("baseline") = "1" And baseline_flag Then
                                            matching_test_event_array(x)("get_raw_data") = "1"
                                            delete_row_flag = False
                                            baseline_flag = False
                                        End If

                                        ' Removing rows is allowed inside this loop because Select
                                        ' returned a separate array, not the table's row
                                        ' collection.
                                        If delete_row_flag Then lcl_dataset.Tables(0).Rows.Remove(matching_test_event_array(x))
                                    Next
                                End If
                            End If
                        Else
                            ' Every matching row is kept. With GET_TEST_EVENT_RAW_DATA true, every
                            ' row gets "1". Otherwise only the newest row and baseline rows do:
                            ' flags 0,1,0 give "1","1","0".
                            For i = 0 To matching_test_event_array.Length - 1
                                Dim get_raw_data As Boolean = is_get_raw_data_flag
                                If Not get_raw_data Then
                                    If i = 0 Or matching_test_event_array(i)("baseline") = "1" Then get_raw_data = True
                                End If
                                If get_raw_data Then
                                    matching_test_event_array(i)("get_raw_data") = "1"
                                Else
                                    matching_test_event_array(i)("get_raw_data") = "0"
                                End If

                            Next
                        End If

                    Next
                    ' Commits the added column values and row removals, so the returned DataSet
                    ' carries no pending changes.
                    lcl_dataset.Tables(0).AcceptChanges()
                End If
                ' Set whenever the main query ran, even if the test-type query definition was not
                ' found and no rows were marked.
                row_count = CStr(lcl_dataset.Tables(0).Rows.Count)
            End If

            lcl_dataset.DataSetName = "Test Events"
            Return lcl_dataset
        Catch ex As Exception
            ' The method name is written into Source before rethrowing, so callers can tell where
            ' the failure happened.
            ex.Source = "getTestEventsByAssetForWSDataSync"
            Throw ex
        Finally
            ' Return has already evaluated lcl_dataset, so setting the variable to Nothing here
            ' does not affect the DataSet handed to the caller.
            lcl_connection.Close()
            lcl_connection = Nothing
            lcl_dataset = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs the minimal test-event query for an asset and returns its DataSet. row_count takes the
    ''' value returned by the _clsDBTest query method, and stays unchanged if the query definition
    ''' is missing.
    ''' </summary>
    Private Function getTestEventsByAssetForDataSync(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        'indicate source location
        Dim lcl_dataset As New DataSet
        Dim lcl_connection As New SqlClient.SqlConnection
        Dim query_list(,) As Object = Nothing

        Try
            '### get info from the xml file based on function name:
            lcl_connection = initializeConnection(connection_string)

            If getQueryInfoFromXML("q_belmemex_minimal_test_event_by_asset", level_2_qry_xml, query_list) Then
                row_count = _clsDBTest.q_belmemex_test_event_by_asset(lcl_connection, incoming_params, query_list, BELMEMEX_DatabaseType.SQL_Server, lcl_dataset)
            End If

            lcl_dataset.DataSetName = "Test Events"
            Return lcl_dataset
        Catch ex As Exception
            ex.Source = "getTestEventsByAssetForDataSync"
            Throw ex
        Finally
            lcl_connection.Close()
            lcl_connection = Nothing
            lcl_dataset = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Re-points the asset's ts_test_location and belmemex_test_event rows at the reference test
    ''' location item that matches their section and technology class. The match also uses the
    ''' asset's drive flag, its excitation type and the current item's test location type. Both
    ''' tables are written in one transaction, and the method returns -1 when it completes.
    ''' </summary>
    Friend Function updateAssetTestLocations(ByVal connection_string As String, ByVal level_2_qry_xml As XmlDocument, ByVal asset_UUID As String) As Integer
        Dim lcl_dataset_tlp As New DataSet
        Dim html_path_array() As DataRow
        Dim lcl_connection As New SqlClient.SqlConnection
        Dim data_adapter As SqlClient.SqlDataAdapter
        Dim transaction As SqlClient.SqlTransaction = Nothing
        Dim command_builder As SqlClient.SqlCommandBuilder
        Dim dynamic_sql As String = ""
        Dim return_count As Integer = 0
        Dim drive_test_flag As Integer = 0
        Dim test_loc_type_id, excite_type, asset_chr_data_id As Integer
        Dim query_list4(,) As Object = Nothing
        Dim incoming_params(0, 2) As String
        Dim row_count As Integer
        ' One UTC timestamp is taken up front, so every row changed in both tables gets the same
        ' gmt_last_updated text.
        Dim gmt_last_updated As DateTime = Now.ToUniversalTime
        Dim current_timestring As String = ""
        Dim new_test_loc_item_id As Integer

        Try
            lcl_connection = initializeConnection(connection_string)

            current_timestring = convertTestDateTimeStandardFormat(CStr(gmt_last_updated), BELMEMEX_GlobalDateTimeFormatEnum.GlobalNoSlashes)

            Dim lcl_dataset_acd As New DataSet
            ' Quotes in the UUID are doubled before it goes into the filter text. The first column
            ' of the first asset_chr_data row with ac_type_code 14 becomes excite_type. With no
            ' row, or a null value, excite_type stays 0.
            _clsDBGlobals.GetTableData(lcl_connection, "asset_chr_data", lcl_dataset_acd, row_count, "WHERE ac_type_code=14 and asset_UUID='" & Replace(asset_UUID, "'", "''") & "'")
            If lcl_dataset_acd.Tables(0).Rows.Count > 0 Then
                If lcl_dataset_acd.Tables(0).Rows(0)(0) IsNot DBNull.Value Then
                    excite_type = CInt(lcl_dataset_acd.Tables(0).Rows(0)(0))
                End If
            End If


            Dim lcl_dataset_da As New DataSet
            _clsDBGlobals.GetTableData(lcl_connection, "drive_on_asset", lcl_dataset_da, row_count, "WHERE asset_UUID='" & Replace(asset_UUID, "'", "''") & "'")
            ' has_drive is a 0 or 1 flag, so the row count is reduced to one: an asset with two
            ' drive_on_asset rows matches reference items whose has_drive is 1.
            drive_test_flag = If(row_count > 0, 1, 0)

            ' The reference-item query is called with blank parameters, so it returns every
            ' reference item, not just those for this asset.
            incoming_params(0, 0) = ""
            incoming_params(0, 1) = ""
            incoming_params(0, 2) = ""
            'get all of the reference test location items
            getQueryInfoFromXML("q_belmemex_test_loc_items_update_reference", level_2_qry_xml, query_list4)
            _clsDBTest.q_belmemex_test_loc_items_update_reference(lcl_connection, incoming_params, query_list4, BELMEMEX_DatabaseType.Access, lcl_dataset_tlp)

            Dim lcl_dt_tlgo As New DataTable

            ' The transaction starts only after the reference reads, so those reads take no part
            ' in it. Every adapter command below must be enlisted in it, because SqlClient rejects
            ' commands on a connection with a pending local transaction unless they are enlisted.
            transaction = lcl_connection.BeginTransaction()

            dynamic_sql = "select * from ts_test_location WHERE asset_UUID=@asset_UUID"
            data_adapter = New SqlClient.SqlDataAdapter(dynamic_sql, lcl_connection)
            data_adapter.SelectCommand.Parameters.AddWithValue("@asset_UUID", If(asset_UUID, ""))
            ' SqlCommandBuilder derives the UPDATE from the SELECT, which needs a primary key or
            ' unique column in the selected table.
            command_builder = New SqlClient.SqlCommandBuilder(data_adapter)
            data_adapter.SelectCommand.Transaction = transaction
            data_adapter.Fill(lcl_dt_tlgo)

            If lcl_dt_tlgo.Rows.Count > 0 Then
                For Each row As DataRow In lcl_dt_tlgo.Rows
                    'test_loc_item_id([test_loc_type_id], [belmemex_as_sect_id], [belmemex_tech_class_id])
                    test_loc_type_id = CInt(lcl_dataset_tlp.Tables(0).Select("test_loc_item_id='" & row("test_loc_item_id") & "'")(0)("test_loc_type_id"))
                    ' First tries a reference item with the same test location type. For example,
                    ' a row whose current item has type 2 looks for section, class, has_drive,
                    ' excite_type and type 2, and only then for type 0.
                    html_path_array = lcl_dataset_tlp.Tables(0).Select("belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "' AND belmemex_tech_class_id = '" & row("belmemex_tech_class_id").ToString & "' and has_drive='" & drive_test_flag & "' and excite_type='" & excite_type & "' and test_loc_type_id='" & test_loc_type_id & "'")
                    If html_path_array.Length = 0 Then
                        html_path_array = lcl_dataset_tlp.Tables(0).Select("belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "' AND belmemex_tech_class_id = '" & row("belmemex_tech_class_id").ToString & "' and has_drive='" & drive_test_flag & "' and excite_type='" & excite_type & "' and test_loc_type_id='0'")
                    End If
                    ' The first match wins when several reference items qualify. If neither lookup
                    ' matched, indexing throws and nothing in either table is saved.
                    row("test_loc_item_id") = html_path_array(0)("test_loc_item_id")
                    row("gmt_last_updated") = current_timestring
                Next
                ' The command builder only creates the UPDATE when asked, and it needs the
                ' transaction assigned like the SELECT. Update then writes only the modified rows.
                If data_adapter.UpdateCommand Is Nothing Then
                    data_adapter.UpdateCommand = command_builder.GetUpdateCommand
                End If
                data_adapter.UpdateCommand.Transaction = transaction
                data_adapter.Update(lcl_dt_tlgo)
            End If


            ' The same re-pointing is repeated for belmemex_test_event inside the same
            ' transaction, with a fresh table and adapter.
            lcl_dt_tlgo = New DataTable
            dynamic_sql = "select * from belmemex_test_event WHERE asset_UUID=@asset_UUID"
            data_adapter = New SqlClient.SqlDataAdapter(dynamic_sql, lcl_connection)
            data_adapter.SelectCommand.Parameters.AddWithValue("@asset_UUID", If(asset_UUID, ""))
            command_builder = New SqlClient.SqlCommandBuilder(data_adapter)
            data_adapter.SelectCommand.Transaction = transaction
            data_adapter.Fill(lcl_dt_tlgo)

            If lcl_dt_tlgo.Rows.Count > 0 Then
                For Each row As DataRow In lcl_dt_tlgo.Rows
                    'test_loc_item_id([test_loc_type_id], [belmemex_as_sect_id], [belmemex_tech_class_id])
                    test_loc_type_id = CInt(lcl_dataset_tlp.Tables(0).Select("test_loc_item_id='" & row("test_loc_item_id") & "'")(0)("test_loc_type_id"))
                    html_path_array = lcl_dataset_tlp.Tables(0).Select("belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "' AND belmemex_tech_class_id = '" & row("belmemex_tech_class_id").ToString & "' and has_drive='" & drive_test_flag & "' and excite_type='" & excite_type & "' and test_loc_type_id='" & test_loc_type_id & "'")
                    If html_path_array.Length = 0 Then
                        html_path_array = lcl_dataset_tlp.Tables(0).Select("belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "' AND belmemex_tech_class_id = '" & row("belmemex_tech_class_id").ToString & "' and has_drive='" & drive_test_flag & "' and excite_type='" & excite_type & "' and test_loc_type_id='0'")
                    End If
                    row("test_loc_item_id") = html_path_array(0)("test_loc_item_id")
                    row("gmt_last_updated") = current_timestring
                Next
                If data_adapter.UpdateCommand Is Nothing Then
                    data_adapter.UpdateCommand = command_builder.GetUpdateCommand
                End If
                data_adapter.UpdateCommand.Transaction = transaction
                data_adapter.Update(lcl_dt_tlgo)
            End If

            ' A single commit covers both tables, so either both sets of changes are stored or
            ' neither is.
            transaction.Commit()

            Return -1
        Catch ex As Exception
            ' Rolls back whatever either table's update had already written before rethrowing.
            If transaction IsNot Nothing Then transaction.Rollback()
            Throw ex
        Finally
            lcl_connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Mirrors the source rows for one alarm site and measurement location into table_name. Rows
    ''' are matched on site, measurement UUID and ordering_seq, plus gmt_event for the peak table.
    ''' For other tables, stored rows without a source counterpart are deleted; peak rows are only
    ''' updated or added. Callers get 0 from every path that does not throw.
    ''' </summary>
    Friend Function updateSpaAlarmRegOrPeak(ByVal connection_string As String, ByVal table_name As String, ByRef source_datatable As DataTable) As Integer
        '##  PURPOSE: UPDATE DATA TO THE TWO ALARM TABLES
        '##  ASSUMPTIONS: DATA IS ARRANGED IN THE SAME ORDER AS THE SENDING SERVER

        If Not isValidDatatable(source_datatable) Then Exit Function

        Dim ds_sql_dataset As DataTable
        Dim alarm_site, meas_loc_uuid As String
        Dim query_filter() As DataRow
        Dim lcl_connection As New SqlClient.SqlConnection
        Dim data_adapter As SqlClient.SqlDataAdapter
        Dim transaction As SqlClient.SqlTransaction = Nothing
        Dim command_builder As SqlClient.SqlCommandBuilder
        Dim dynamic_sql As String = ""

        Try
            lcl_connection = initializeConnection(connection_string)
            transaction = lcl_connection.BeginTransaction()

            ' The destination table is named after the source table so that the builder's commands
            ' and the source line up by name.
            ds_sql_dataset = New DataTable(source_datatable.TableName)

            'Build where clause for finding matching data
            alarm_site = source_datatable.Rows(0)("alarm_db_site")
            meas_loc_uuid = source_datatable.Rows(0)("meas_loc_UUID")
            dynamic_sql = "SELECT " & table_name & ".* FROM " & table_name & " WHERE (alarm_db_site = @alarm_db_site) AND (meas_loc_UUID = @meas_loc_UUID)"

            ' Peak rows are also narrowed by every gmt_event in the source, one parameter per
            ' distinct value. For 3 distinct values this is ( gmt_event=@gmt_event0 or
            ' gmt_event=@gmt_event1 or gmt_event=@gmt_event2 ).
            Dim gmt_event_table As DataTable = Nothing
            ' The table-name check is case-insensitive, so any casing of belmemex_spa_peak takes
            ' the peak path.
            If table_name.ToLower = "belmemex_spa_peak" Then
                ' ToTable(True, ...) keeps one row for each distinct gmt_event, so a repeated
                ' timestamp gets a single parameter.
                gmt_event_table = New DataView(source_datatable).ToTable(True, "gmt_event")
                dynamic_sql = dynamic_sql & " and ("
                'Peak file can contain data for multiple time stamps so add them to the query too
                For x = 0 To gmt_event_table.Rows.Count - 1
                    dynamic_sql = dynamic_sql & " gmt_event=@gmt_event" & x & " "
                    If x < gmt_event_table.Rows.Count - 1 Then dynamic_sql = dynamic_sql & " or "
                Next

                dynamic_sql = dynamic_sql & ")"
            End If

            data_adapter = New SqlClient.SqlDataAdapter(dynamic_sql, lcl_connection)
            data_adapter.SelectCommand.Parameters.AddWithValue("@alarm_db_site", alarm_site)
            data_adapter.SelectCommand.Parameters.AddWithValue("@meas_loc_UUID", meas_loc_uuid)
            If table_name.ToLower = "belmemex_spa_peak" Then
                ' Parameter names are built with the same index x as in the SQL text, so
                ' @gmt_eventN is bound to the Nth distinct value.
                For x = 0 To gmt_event_table.Rows.Count - 1
                    data_adapter.SelectCommand.Parameters.AddWithValue("@gmt_event" & x, gmt_event_table.Rows(x)("gmt_event"))
                Next
            End If
            command_builder = New SqlClient.SqlCommandBuilder(data_adapter)
            data_adapter.SelectCommand.Transaction = transaction
            data_adapter.Fill(ds_sql_dataset)

            ' Example: if the database holds ordering_seq 1,2,3 and the source holds 1,3, the row
            ' with 2 is marked for deletion. Iterating backwards keeps the indices valid while
            ' rows change state.
            If table_name.ToLower <> "belmemex_spa_peak" Then

                'Delete all rows there are no longer data for, leaving those that exist but must be updated
                'as well as those that must be added.
                For i As Integer = ds_sql_dataset.Rows.Count - 1 To 0 Step -1
                    With ds_sql_dataset.Rows(i)
                        query_filter = source_datatable.Select("alarm_db_site = '" & .Item("alarm_db_site") & "'" & " AND meas_loc_UUID = '" & .Item("meas_loc_UUID").ToString() & "' and ordering_seq='" & .Item("ordering_seq") & "'")
                    End With

                    If query_filter.Length = 0 Then
                        ds_sql_dataset.Rows(i).Delete()
                    End If
                Next i
            End If

            Dim current_unique_set As DataRow
            Dim dr As DataRow
            Dim dc As DataColumn
            'Add/update records in dataset (if not found add one, if found already, update it)
            For Each current_unique_set In source_datatable.Rows
                'Check for record in main table
                Dim peak_filter As String = ""
                ' The peak table can hold several timestamps for the same sequence, so gmt_event
                ' becomes part of the match key.
                If table_name.ToLower = "belmemex_spa_peak" Then peak_filter = " and gmt_event='" & current_unique_set.Item("gmt_event").ToString() & "'"
                ' Select returns current rows by default, so rows marked deleted above are never
                ' matched as update targets.
                query_filter = ds_sql_dataset.Select("alarm_db_site = '" & current_unique_set.Item("alarm_db_site") & "'" & " AND meas_loc_UUID = '" & current_unique_set.Item("meas_loc_UUID").ToString() & "' and ordering_seq='" & current_unique_set.Item("ordering_seq") & "'" & peak_filter)

                If query_filter.Length > 0 Then 'Update the record in the main table
                    ' Only columns present in both tables are copied. Extra source columns are
                    ' ignored, and destination-only columns keep their values, or stay empty on
                    ' new rows.
                    For Each dc In ds_sql_dataset.Columns
                        If source_datatable.Columns.Contains(dc.ColumnName) Then
                            query_filter(0)(dc.ColumnName) = current_unique_set(dc.ColumnName)
                        End If
                    Next
                Else 'Record was not found so add it to the main table
                    dr = ds_sql_dataset.NewRow

                    For Each dc In ds_sql_dataset.Columns
                        If source_datatable.Columns.Contains(dc.ColumnName) Then
                            dr(dc.ColumnName) = current_unique_set(dc.ColumnName)
                        End If
                    Next
                    ds_sql_dataset.Rows.Add(dr)
                End If

            Next current_unique_set

            ' UPDATE, INSERT and DELETE are all generated, because one Update call can contain
            ' every kind of change, and each must join the transaction.
            If data_adapter.UpdateCommand Is Nothing Then
                data_adapter.UpdateCommand = command_builder.GetUpdateCommand
            End If
            data_adapter.UpdateCommand.Transaction = transaction

            If data_adapter.InsertCommand Is Nothing Then
                data_adapter.InsertCommand = command_builder.GetInsertCommand
            End If
            data_adapter.InsertCommand.Transaction = transaction

            If data_adapter.DeleteCommand Is Nothing Then
                data_adapter.DeleteCommand = command_builder.GetDeleteCommand
            End If
            data_adapter.DeleteCommand.Transaction = transaction

            ' With no pending changes the method returns before Update, and the uncommitted
            ' transaction ends when Finally closes the connection.
            Dim tblchanges As DataTable = ds_sql_dataset.GetChanges()
            If Not isValidDatatable(tblchanges) Then
                'nothing to update so return
                Return 0
            End If
            '************************************************************************************
            ' Commit all records to the table
            '************************************************************************************
            data_adapter.Update(ds_sql_dataset)

            ' Commits the deletions, updates and inserts together.
            transaction.Commit()
        Catch ex As Exception
            If transaction IsNot Nothing Then transaction.Rollback()
            Throw ex
        Finally
            lcl_connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Delegates to getListFromDBUsingLookupXML, using its own name as the lookup key.
    ''' AcceptChanges then clears pending row states before the DataSet is returned.
    ''' </summary>
    Public Function getBelmeMexAssetParentsByAssetList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim lcl_dataset As DataSet

        lcl_dataset = getListFromDBUsingLookupXML("getBelmeMexAssetParentsByAssetList", connection_string, incoming_params, level_2_qry_xml, row_count)
        lcl_dataset.AcceptChanges()

        Return lcl_dataset
    End Function
    ''' <summary>
    ''' Deletes agent_info rows whose seat or profile expired before a cutoff time, except those
    ''' whose logon mode is in the comma-separated bypass list. The cutoff is seat_expiration_time
    ''' when given, otherwise the database server's current time. Returns 1 when it finishes without
    ''' deleting or after committing, and 0 if no changes were pending.
    ''' </summary>
    Friend Function deleteExpiredSeats(ByVal connection_string As String, ByVal seat_expiration_time As String, ByVal logon_mode_bypass As String) As Integer
        'delete the seats that have expired
        Dim dynamic_sql1 As String
        Dim ds_sql_dataset As DataTable
        Dim lcl_connection As New SqlClient.SqlConnection
        Dim data_adapter As SqlClient.SqlDataAdapter
        Dim transaction As SqlClient.SqlTransaction = Nothing
        Dim command_builder As SqlClient.SqlCommandBuilder
        Dim incoming_values(1) As String

        Try
            Dim current_time_string As String
            ' Using the server's clock when no time is given keeps the cutoff consistent with
            ' times stored by the database, whatever the local clock says.
            If seat_expiration_time <> "" Then
                current_time_string = seat_expiration_time
            Else
                Dim ds_time As New DataSet
                ds_time = getDBServerTime(connection_string)
                Dim current_datetime As DateTime = CDate(ds_time.Tables(0).Rows(0).Item("now_datetime"))
                ' The server time is turned into the GlobalNoSlashes text form, and @current_time
                ' compares it with the expiry columns as a string.
                current_time_string = convertTestDateTimeStandardFormat(CStr(current_datetime), BELMEMEX_GlobalDateTimeFormatEnum.GlobalNoSlashes)
            End If
            ' A row matches when its seat expired and it has no profile expiry, or when its
            ' profile expired and it has a logon mode. The outer parenthesis is closed only after
            ' the optional bypass clause.
            dynamic_sql1 = "SELECT * FROM agent_info" _
                        & " where ((gmt_seat_expire <@current_time " _
                        & " and gmt_profile_expire is null ) or (gmt_profile_expire <@current_time and logon_mode is not null) "
            Dim bypass_modes As New System.Collections.Generic.List(Of String)
            If logon_mode_bypass <> "" Then
                Dim bypass_names As New System.Collections.Generic.List(Of String)
                ' Items may come quoted or bare. Surrounding single quotes are stripped and
                ' doubled quotes undone, so "'a''b', c" yields a'b and c as @logon_mode0 and
                ' @logon_mode1.
                For Each bypass_item As String In logon_mode_bypass.Split(","c)
                    Dim bypass_mode As String = bypass_item.Trim()
                    If bypass_mode.Length >= 2 AndAlso bypass_mode.StartsWith("'") AndAlso bypass_mode.EndsWith("'") Then
                        bypass_mode = bypass_mode.Substring(1, bypass_mode.Length - 2).Replace("''", "'")
                    End If
                    ' The name's index is taken from bypass_modes.Count before the value is added,
                    ' so each name pairs with the value at the same position.
                    bypass_names.Add("@logon_mode" & bypass_modes.Count)
                    bypass_modes.Add(bypass_mode)
                Next
                ' Because AND binds tighter than OR in SQL, this clause narrows only the
                ' profile-expiry branch of the condition above.
                dynamic_sql1 = dynamic_sql1 & " and logon_mode not in (" & String.Join(",", bypass_names) & ") "
            End If
            dynamic_sql1 = dynamic_sql1 & ") "


            lcl_connection = initializeConnection(connection_string)
            transaction = lcl_connection.BeginTransaction()

            ds_sql_dataset = New DataTable("agent_info")
            data_adapter = New SqlClient.SqlDataAdapter(dynamic_sql1, lcl_connection)
            data_adapter.SelectCommand.Parameters.AddWithValue("@current_time", If(current_time_string, ""))
            For x As Integer = 0 To bypass_modes.Count - 1
                data_adapter.SelectCommand.Parameters.AddWithValue("@logon_mode" & x, bypass_modes(x))
            Next
            command_builder = New SqlClient.SqlCommandBuilder(data_adapter)
            data_adapter.SelectCommand.Transaction = transaction

            data_adapter.Fill(ds_sql_dataset)

            If ds_sql_dataset.Rows.Count > 0 Then
                ' Every fetched row matched the expiry filter, so all are marked for deletion;
                ' deleting backwards keeps indices valid.
                For x As Integer = ds_sql_dataset.Rows.Count - 1 To 0 Step -1
                    ds_sql_dataset.Rows(x).Delete()
                Next


                ' Only deletions are pending, but the UPDATE command is generated and enlisted as
                ' well, so every command the adapter holds uses the transaction.
                If data_adapter.UpdateCommand Is Nothing Then
                    data_adapter.UpdateCommand = command_builder.GetUpdateCommand
                End If
                data_adapter.UpdateCommand.Transaction = transaction

                If data_adapter.DeleteCommand Is Nothing Then
                    data_adapter.DeleteCommand = command_builder.GetDeleteCommand
                End If
                data_adapter.DeleteCommand.Transaction = transaction

                Dim tblchanges As DataTable = ds_sql_dataset.GetChanges()
                If Not isValidDatatable(tblchanges) Then
                    'nothing to update so return
                    Return 0
                End If
                '************************************************************************************
                ' Commit all records to the table
                '************************************************************************************
                data_adapter.Update(ds_sql_dataset)

                ' Runs only when at least one row matched. Otherwise the transaction begun above
                ' ends when Finally closes the connection.
                transaction.Commit()
            End If
        Catch ex As Exception
            If transaction IsNot Nothing Then transaction.Rollback()
            Throw ex
        Finally
            lcl_connection.Close()
        End Try

        Return 1
    End Function

End Class

End Namespace
