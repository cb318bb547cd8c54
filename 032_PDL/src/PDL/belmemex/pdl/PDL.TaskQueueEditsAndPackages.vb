' Provides the data-access calls for the EAC task queue, EAC task packages, the EAM test queue and
' the test-event channel test setup. Each query packs two parallel arrays (parameter names and
' values, led by the SQL authentication connection string) into getList or processGetObjectRequest
' under an action name, and most then rewrite the data_value column from stored bytes into text.
' Writes run the other way: unicodeEncodeDataColumn is applied to data_value before insertIntoDB
' or updateDB. Removals first fetch the matching rows and then hand that dataset to a delete call.
' The column converters share one pattern: fill a temporary column, drop the original, rename the
' temporary one, then accept changes.
Imports belmemex.util

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable

        ''' <summary>
        ''' Returns True only when a site row is found for site_code and insertIntoDB reports
        ''' success. If no site matches, or anything throws, the result is False. return_dataset is
        ''' passed straight through to insertIntoDB.
        ''' </summary>
        Public Function createTestEventChannelTestSetup(ByRef incoming_dateset As System.Data.DataSet, Optional ByRef return_dataset As System.Data.DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
            Dim ret_val As Boolean = False
            Try
                ' The dataset name and the encoded data_value column are set on the caller's own
                ' dataset, since it is passed ByRef, so the caller sees both changes after the
                ' call.
                incoming_dateset.DataSetName = "insert_belmemex_test_event_test_setup"
                unicodeEncodeDataColumn(incoming_dateset, "data_value", "")
                Dim sites_dataset As New System.Data.DataSet
                Dim return_sites_count As String = ""
                ' Only the first table's first row is used. The count returned through
                ' return_sites_count is not read afterwards.
                sites_dataset = getSitesList(site_code, False, False, return_sites_count)
                If sites_dataset.Tables(0).Rows.Count > 0 Then
                    Dim site_row As System.Data.DataRow = sites_dataset.Tables(0).Rows(0)
                    ' The enterprise_id of the first site row is passed in both branches; only the
                    ' next argument differs. With a local database it is the licensing serial
                    ' number. Otherwise it is the first five characters of site_id, so "ABCDEFGH"
                    ' becomes "ABCDE", and a shorter id such as "ABC" is passed whole by Left.
                    If HasLocalDB() Then
                        ret_val = insertIntoDB("createTestEventChannelTestSetup", incoming_dateset, return_dataset, CStr(site_row.Item("enterprise_id")), CStr(_licensing.SerialNumber), True, 1, site_code)
                    Else
                        ret_val = insertIntoDB("createTestEventChannelTestSetup", incoming_dateset, return_dataset, CStr(site_row.Item("enterprise_id")), Left(CStr(site_row.Item("site_id")), 5), True, 1, site_code)
                    End If
                    site_row = Nothing
                End If
            Catch ex As Exception
                ' The exception is swallowed without being logged, so a missing Tables(0) and a
                ' failed insert both look the same to the caller: a plain False.
                ret_val = False
            End Try
            Return ret_val
        End Function

        ' conversion functions

        ''' <summary>
        ''' takes a get object request response and converts the base 64 encoded binary data stream back to a binary value array
        ''' </summary>
        Private Sub ConvertBase64StringToArray(ByRef incoming_dataset As System.Data.DataSet, ByVal table_name As String, ByVal column_name As String)

            ' Decoded values are built in a side column named after the source, so "samples" is
            ' staged in "samples_int". The Finally block later swaps it in under the original
            ' name, so callers see the same column name holding Single arrays instead of base64
            ' text.
            Dim binary_column As String = column_name & "_int"
            Dim base_64_string As String
            Dim temp_row As System.Data.DataRow
            Dim return_bytes() As Byte
            Dim value_array() As Single
            Try
                If General.isValidDataset(incoming_dataset) Then
                    If incoming_dataset.Tables.Contains(table_name) Then
                        If incoming_dataset.Tables(table_name).Rows.Count > 0 Then
                            value_array = Nothing

                            ' The side column is typed Object so that each cell can hold a whole
                            ' Single array. It is added only when absent, so an existing column of
                            ' that name is reused.
                            If Not incoming_dataset.Tables(table_name).Columns.Contains(binary_column) Then
                                Dim new_binary_column As New System.Data.DataColumn(binary_column, System.Type.GetType("System.Object"))
                                incoming_dataset.Tables(table_name).Columns.Add(new_binary_column)
                            End If

                            For Each temp_row In incoming_dataset.Tables(table_name).Rows
                                ' A null or invalid cell leaves only its own row DBNull.
                                Try
                                    base_64_string = CStr(temp_row.Item(column_name))
                                    ' Each cell is read as text, decoded from base64 into raw
                                    ' bytes, and those bytes are turned into a Single array by
                                    ' General.BinarytoIEEE before being stored in the side column.
                                    return_bytes = System.Convert.FromBase64String(base_64_string)
                                    General.BinarytoIEEE(return_bytes, value_array)
                                    temp_row.Item(binary_column) = value_array
                                Catch ex As Exception
                                    Debug.DisplayError(ex, "Error pdo 19209")
                                End Try
                            Next

                        End If
                    End If
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19209")
            Finally
                ' A row whose cell could not be decoded is DBNull here; the other rows keep
                ' their arrays.
                If General.isValidDataset(incoming_dataset) Then
                    If incoming_dataset.Tables.Contains(table_name) Then
                        If incoming_dataset.Tables(table_name).Columns.Contains(column_name) Then
                            ' The swap runs in Finally, so it also happens when the outer block
                            ' throws part way through. The source column is removed before the
                            ' rename, which avoids a duplicate-name clash.
                            incoming_dataset.Tables(table_name).Columns.Remove(column_name)
                        End If
                        If incoming_dataset.Tables(table_name).Columns.Contains(binary_column) Then
                            incoming_dataset.Tables(table_name).Columns(binary_column).ColumnName = column_name
                        End If
                    End If
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Turns a byte-array column into text in place. A byte stream that, read as UTF-16, starts
        ''' with the nine-character marker is treated as Unicode with the marker stripped. Anything
        ''' else is decoded byte by byte as ASCII, and the .NET ASCII decoder turns bytes above 127
        ''' into "?".
        ''' </summary>
        Private Sub unicodeDecodeDataColumn(ByRef incoming_dataset As System.Data.DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
            Dim ascii_encoding As New System.Text.ASCIIEncoding()
            Dim temp_column_name As String = column_name & "_temp"
            Dim temp_table As New System.Data.DataTable
            Try
                ' A template (no rows) is decoded too: its data_value column becomes text, as the lists' do.
                If incoming_dataset IsNot Nothing AndAlso incoming_dataset.Tables.Count > 0 Then
                    ' With no table name, or a name that is not in the dataset, the first table is
                    ' used, so a misspelt name silently converts Tables(0) instead.
                    If table_name = "" Then
                        'use the first table
                        temp_table = incoming_dataset.Tables(0)
                    Else
                        'use the supplied table
                        If incoming_dataset.Tables.Contains(table_name) Then
                            temp_table = incoming_dataset.Tables(table_name)
                        Else
                            'use the first table
                            temp_table = incoming_dataset.Tables(0)
                        End If
                    End If
                    If temp_table.Columns.Contains(column_name) Then
                        ' Columns.Add with only a name creates a String column, which is why the
                        ' renamed column ends up holding text rather than bytes.
                        temp_table.Columns.Add(temp_column_name)
                        For Each cur_row As System.Data.DataRow In temp_table.Rows
                            ' DBNull cells are skipped, so those rows stay DBNull in the new
                            ' column. A non-null cell that is not a Byte array fails the CType and
                            ' ends the whole conversion in the outer Catch.
                            If Not cur_row.Item(column_name) Is System.DBNull.Value Then
                                Dim test_string As String = System.Text.Encoding.Unicode.GetString(CType(cur_row.Item(column_name), Byte()))
                                ' The marker is nine characters long, which matches Substring(9).
                                ' A UTF-16 string of the marker followed by "abc" therefore yields
                                ' "abc".
                                If test_string.StartsWith("@<('.'<)@") Then
                                    'unicode encoded value
                                    cur_row.Item(temp_column_name) = test_string.Substring(9)
                                Else
                                    'ascii encoded vallue, decode as ascii
                                    cur_row.Item(temp_column_name) = ascii_encoding.GetString(CType(cur_row.Item(column_name), Byte()))
                                End If
                            End If
                        Next
                        'remove the old column
                        temp_table.Columns.Remove(column_name)
                        'rename the temp column
                        temp_table.Columns(temp_column_name).ColumnName = column_name
                        ' Filling the new column marks every row Modified. Accepting here resets
                        ' them to Unchanged, so the GetChanges(Modified) call in editEACTaskQueue
                        ' later picks up only rows the caller really edited. It also accepts
                        ' pending changes in every other table of the dataset.
                        incoming_dataset.AcceptChanges()
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18150")
            End Try
        End Sub

        ''' <summary>
        ''' Replaces a column of encoded XML, held either as a byte array or as base64 text, with
        ''' the decoded XML string from General.getEncodedXMLFile. It uses the same table choice,
        ''' temporary column, swap and AcceptChanges steps as unicodeDecodeDataColumn.
        ''' </summary>
        Private Sub decryptDataColumn(ByRef incoming_dataset As System.Data.DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")

            Dim temp_column_name As String = column_name & "_temp"
            Dim temp_table As New System.Data.DataTable
            Dim byte_data As Byte()
            Dim temp_xml_string As String


            Try
                If General.isValidDataset(incoming_dataset) Then
                    If table_name = "" Then
                        'use the first table
                        temp_table = incoming_dataset.Tables(0)
                    Else
                        'use the supplied table
                        If incoming_dataset.Tables.Contains(table_name) Then
                            temp_table = incoming_dataset.Tables(table_name)
                        Else
                            'use the first table
                            temp_table = incoming_dataset.Tables(0)
                        End If
                    End If
                    If temp_table.Columns.Contains(column_name) Then
                        ' The temporary column is reused if it already exists, so a leftover
                        ' "_temp" column does not make Columns.Add throw.
                        If Not temp_table.Columns.Contains(temp_column_name) Then
                            temp_table.Columns.Add(temp_column_name)

                        End If
                        temp_xml_string = ""

                        For Each cur_row As System.Data.DataRow In temp_table.Rows
                            If Not cur_row.Item(column_name) Is System.DBNull.Value Then
                                ' For a byte-array cell, ToString gives the type name, which is
                                ' never empty. An empty byte array therefore gets past this test
                                ' and is stopped instead by the byte_data.Length check below.
                                If cur_row.Item(column_name).ToString.Length > 0 Then
                                    'decrypt the column into the temp column
                                    Try
                                        ' TypeName reports a byte array as "Byte()". Any other
                                        ' value, usually a String, is taken as base64 text, and
                                        ' malformed base64 throws into the per-row Catch, which
                                        ' leaves that row DBNull.
                                        If TypeName(cur_row.Item(column_name)) <> "Byte()" Then
                                            'convert from base64
                                            byte_data = System.Convert.FromBase64String(cur_row.Item(column_name).ToString)
                                        Else
                                            byte_data = CType(cur_row.Item(column_name), Byte())
                                        End If
                                        If byte_data.Length > 0 Then
                                            ' The text is written only when getEncodedXMLFile
                                            ' returns True. A row that fails to decode keeps
                                            ' DBNull in the new column, and the loop goes on to
                                            ' the next row.
                                            If General.getEncodedXMLFile(byte_data, temp_xml_string) Then
                                                'set the return value
                                                cur_row.Item(temp_column_name) = temp_xml_string
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                End If
                            End If
                        Next

                        'remove the old column
                        temp_table.Columns.Remove(column_name)
                        'rename the temp column
                        temp_table.Columns(temp_column_name).ColumnName = column_name
                        ' As in the Unicode decoder, accepting changes keeps the column swap from
                        ' marking rows Modified.
                        incoming_dataset.AcceptChanges()
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18234")
            End Try


        End Sub

        ' eac task queue queries
        Public Function getEACTaskQueueByDate(Optional ByVal gmt_request_time As String = "", Optional ByVal greater_than_test_date As String = "", Optional ByVal less_than_test_date As String = "", Optional ByVal eac_UUID As String = "", Optional ByVal eam_UUID As String = "", Optional ByVal completed_value As String = "", Optional ByVal get_first_result As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            ' Names and values are matched by position, so both arrays must keep the same order
            ' and length. For example, index 3 pairs "request_less_than_date" with
            ' less_than_test_date. Adding a parameter means inserting it at the same index in both
            ' arrays.
            Dim table_names() As String = {"sConnectToken", "gmt_request_time", "request_greater_than_date", "request_less_than_date", "eac_UUID", "eam_UUID", "completed", "get_first_result", "count_only"}
            ' The two Boolean flags are turned into strings by convertCountOnly before being sent,
            ' while completed_value is passed exactly as the caller supplied it.
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, gmt_request_time, greater_than_test_date, less_than_test_date, eac_UUID, eam_UUID, completed_value, convertCountOnly(get_first_result), convertCountOnly(count_only)}
            Try

                ' row_count is handed to getList ByRef, so the caller's variable receives whatever
                ' getList sets. If getList throws, the error is logged and Nothing is returned.
                return_dataset = getList("getEACTaskQueue", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19106")
            End Try
            Return return_dataset
        End Function

        Public Function getEACTaskQueueListByDate(Optional ByVal gmt_request_time As String = "", Optional ByVal greater_than_test_date As String = "", Optional ByVal less_than_test_date As String = "", Optional ByVal request_minimum_date As String = "", Optional ByVal request_maximum_date As String = "",
                                                  Optional ByVal eac_UUID As String = "", Optional ByVal eam_UUID As String = "", Optional ByVal completed_value As String = "", Optional ByVal eam_action_type As String = "",
                                                  Optional ByVal lc_is_pending As String = "0", Optional ByVal get_first_result As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = {"sConnectToken", "gmt_request_time", "request_greater_than_date", "request_less_than_date", "request_minimum_date", "request_maximum_date", "eac_UUID", "eam_UUID", "completed", "eam_action_type", "lc_ispending", "get_first_result", "count_only"}
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, gmt_request_time, greater_than_test_date, less_than_test_date, request_minimum_date, request_maximum_date, eac_UUID, eam_UUID, completed_value, eam_action_type, lc_is_pending, convertCountOnly(get_first_result), convertCountOnly(count_only)}
            Try
                ' Unlike the other queries, this one goes through processGetObjectRequest under
                ' its own action name, and no data_value decoding follows, so any such column
                ' comes back in the form that call returns.
                Dim action_text As String = "getEACTaskQueueTaskListWithMinimumFields"
                ' lc_is_pending defaults to "0" here, whereas the pending filters in the EAM
                ' queries default to "".
                return_dataset = processGetObjectRequest(action_text, table_names, table_values, row_count, Nothing, "")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19106")
            End Try
            Return return_dataset
        End Function

        Public Function getEACTaskQueueByPriority(Optional ByVal priority_value As String = "", Optional ByVal greater_than_priority As String = "", Optional ByVal less_than_priority As String = "", Optional ByVal eac_UUID As String = "", Optional ByVal eam_UUID As String = "", Optional ByVal completed_value As String = "", Optional ByVal get_first_result As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = {"sConnectToken", "priority", "greater_than_priority", "less_than_priority", "eac_UUID", "eam_UUID", "completed", "get_first_result", "count_only"}
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, priority_value, greater_than_priority, less_than_priority, eac_UUID, eam_UUID, completed_value, convertCountOnly(get_first_result), convertCountOnly(count_only)}
            Try

                ' This uses the same action as getEACTaskQueueByDate. Only the parameter names
                ' differ (priority bounds instead of date bounds), and they decide which filter is
                ' applied.
                return_dataset = getList("getEACTaskQueue", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19106")
            End Try
            Return return_dataset
        End Function

        ' eac task queue functions
        Public Function getEACTaskQueueList(Optional ByVal task_UUID As String = "", Optional ByVal eam_UUID As String = "", Optional ByVal test_type_id As String = "", Optional ByVal completed_value As String = "", Optional ByVal pending_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = {"sConnectToken", "task_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "count_only"}
            ' pending_only is a Boolean here and goes through convertCountOnly. The EAM queries
            ' below take their pending filter as a raw string instead.
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, task_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), convertCountOnly(count_only)}
            Try

                return_dataset = getList("getEACTaskQueueList", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19129")
            End Try
            Return return_dataset
        End Function

        Public Function getEACTaskPackageTemplate() As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = {"sConnectToken", "structure_only"}
            ' Sends "1" for structure_only to the package list action, asking for an empty table
            ' shape that can be filled and written back.
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "1"}
            ' The count is received into a local variable and then discarded.
            Dim row_count As String = ""
            Try

                return_dataset = getList("getEACTaskPackageList", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18242")
            End Try
            Return return_dataset
        End Function

        Public Function getEACTaskPackageList(Optional ByVal task_uuid As String = "", Optional ByVal test_event_uuid As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing

            Dim table_names() As String = {"sConnectToken", "task_UUID", "test_event_uuid", "count_only"}
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, task_uuid, test_event_uuid, convertCountOnly(count_only)}
            Try

                return_dataset = getList("getEACTaskPackageList", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18242")
            End Try
            Return return_dataset
        End Function

        Public Function removeEACTaskPackageByTestEvent(ByVal test_event_uuid As String) As Boolean
            Dim my_dataset As System.Data.DataSet = Nothing
            Dim return_val As Boolean = True
            Try

                ' Skips task_uuid positionally, so it stays "" and only the test event filter is
                ' applied.
                my_dataset = getEACTaskPackageList(, test_event_uuid)
                ' An empty result counts as success and returns True without calling
                ' removeEACTaskPackage. If the lookup returned Nothing, Tables(0) throws here and
                ' the result becomes False.
                If my_dataset.Tables(0).Rows.Count > 0 Then
                    return_val = removeEACTaskPackage(my_dataset)
                End If

            Catch ex As Exception
                return_val = False
                Debug.DisplayError(ex, "Error pdo 18791")
            End Try
            Return return_val
        End Function

        Public Function removeEACTaskQueue(ByVal task_uuid As String) As Boolean
            Dim my_dataset As System.Data.DataSet = Nothing
            Dim return_val As Boolean = True
            Try

                ' The fetched variable is typed DataSet, so the next call binds to the DataSet
                ' overload of removeEACTaskQueue rather than recursing into this String overload.
                my_dataset = getEACTaskQueueList(task_uuid)
                If my_dataset.Tables(0).Rows.Count > 0 Then
                    return_val = removeEACTaskQueue(my_dataset)
                End If

            Catch ex As Exception
                return_val = False
                Debug.DisplayError(ex, "Error pdo 18791")
            End Try
            Return return_val
        End Function

        ' remove from the database
        Public Function removeEACTaskQueue(ByRef eac_task_dataset As System.Data.DataSet) As Boolean
            Dim return_val As Boolean = True
            Try

                If General.isValidDataset(eac_task_dataset) Then
                    ' Only when the dataset and its first table pass the validity checks is a
                    ' delete sent. Otherwise the default True is returned without touching the
                    ' database.
                    Dim belmemex_enterprise_table As System.Data.DataTable = eac_task_dataset.Tables(0)
                    If General.isValidDatatable(belmemex_enterprise_table) Then
                        ' The dataset and its first table are renamed on the caller's object,
                        ' because the parameter is ByRef, before being passed to removeFromDB.
                        eac_task_dataset.DataSetName = "delete_eac_task_queue"
                        eac_task_dataset.Tables(0).TableName = "eac_task_queue"
                        return_val = removeFromDB("delete_eac_task_queue", eac_task_dataset)
                    End If
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19831")
            End Try
            Return return_val
        End Function

        ' update in the database
        Public Function editEACTaskQueue(ByRef eac_task_queue_dataset As System.Data.DataSet, Optional ByVal selected_site As String = "") As Boolean
            Dim return_val As Boolean = False
            ' GetChanges runs before the Try, so a Nothing dataset throws to the caller. It copies
            ' only rows in the Modified state, so added or deleted rows are never sent, and it
            ' returns Nothing when no row was modified.
            Dim temp_dataset As System.Data.DataSet = eac_task_queue_dataset.GetChanges(System.Data.DataRowState.Modified)
            Try
                If Not temp_dataset Is Nothing Then
                    ' Encoding is applied to the copy, so the caller's data_value text is left as
                    ' it is, and the caller's rows still show as Modified after the call.
                    unicodeEncodeDataColumn(temp_dataset, "data_value", "")
                    temp_dataset.DataSetName = "update_eac_task_queue"
                    updateDB("editEACTaskQueue", temp_dataset, False, False, selected_site, True)
                End If
                ' True means only that nothing threw, including the case of no modified rows. The
                ' value returned by updateDB is not used.
                return_val = True
            Catch ex As Exception
                return_val = False
            End Try
            Return return_val
        End Function

        Public Function editEACTaskQueueNoDataValue(ByRef eac_task_queue_dataset As System.Data.DataSet, Optional ByVal selected_site As String = "") As Boolean
            Dim return_val As Boolean = False
            Dim temp_dataset As System.Data.DataSet = eac_task_queue_dataset.GetChanges(System.Data.DataRowState.Modified)
            Try
                If Not temp_dataset Is Nothing Then
                    ' Same as editEACTaskQueue but sent under a different action, and data_value
                    ' is not encoded first.
                    updateDB("editEACTaskQueueNoDataValue", temp_dataset, False, False, selected_site, True)
                End If
                return_val = True
            Catch ex As Exception
                return_val = False
            End Try
            Return return_val
        End Function


        ' eam saved config schedule queries
        Public Function getEAMScheduledTestQueue(Optional ByVal eam_uuid As String = "", Optional ByVal sched_config_uuid As String = "00000000-0000-0000-0000-000000000000", Optional sched_config_section_uuid As String = "", Optional ByVal completed_only As String = "", Optional ByVal pending_only As String = "", Optional ByVal structure_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = Nothing
            Dim table_values() As String = Nothing
            ' An empty sched_config_uuid is replaced with the string form of Guid.Empty, so
            ' passing "" and omitting the argument send the same value.
            If sched_config_uuid = "" Then
                sched_config_uuid = System.Guid.Empty.ToString
            End If
            table_names = {"sConnectToken", "eam_uuid", "sched_config_uuid", "sched_config_section_uuid", "completed_only", "lc_IsPending", "structure_only", "count_only"}
            table_values = {_connectToken.GetSqlAuthenticationConnectionString, eam_uuid, sched_config_uuid, sched_config_section_uuid, completed_only, pending_only, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try

                return_dataset = getList("getEAMTestQueue", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18609")
            End Try
            Return return_dataset
        End Function

        Public Function getIncompleteEAMScheduledTestQueue(Optional ByVal eam_uuid As String = "", Optional ByVal sched_config_uuid As String = "00000000-0000-0000-0000-000000000000", Optional sched_config_section_uuid As String = "", Optional ByVal pending_only As String = "", Optional ByVal structure_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = Nothing
            Dim table_values() As String = Nothing
            If sched_config_uuid = "" Then
                sched_config_uuid = System.Guid.Empty.ToString
            End If
            table_names = {"sConnectToken", "eam_uuid", "sched_config_uuid", "sched_config_section_uuid", "completed", "lc_IsPending", "structure_only", "count_only"}
            ' This is the getEAMScheduledTestQueue request with "completed" fixed to "0" in place
            ' of the caller's completed_only filter. The parameter name also differs: "completed"
            ' here versus "completed_only" there.
            table_values = {_connectToken.GetSqlAuthenticationConnectionString, eam_uuid, sched_config_uuid, sched_config_section_uuid, "0", pending_only, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try

                return_dataset = getList("getEAMTestQueue", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18609")
            End Try
            Return return_dataset
        End Function

        Public Function getEAMTestQueue(Optional ByVal task_UUID As String = "", Optional ByVal eam_UUID As String = "", Optional ByVal test_type_id As String = "", Optional ByVal include_task_uuid_list As String = "", Optional ByVal completed_value As String = "", Optional ByVal pending_only As String = "", Optional ByVal structure_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
            Dim return_dataset As System.Data.DataSet = Nothing
            Dim table_names() As String = {"sConnectToken", "task_UUID", "eam_UUID", "test_type_id", "include_task_uuid_list", "completed", "lc_IsPending", "structure_only", "count_only"}
            Dim table_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, task_UUID, eam_UUID, test_type_id, include_task_uuid_list, completed_value, pending_only, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try

                ' Uses the same getEAMTestQueue action as the scheduled queries, but filters by
                ' task, test type and an include list instead of by schedule configuration. No
                ' empty-value substitution is made for any argument.
                return_dataset = getList("getEAMTestQueue", table_names, table_values, row_count, Nothing, "")
                unicodeDecodeDataColumn(return_dataset, "data_value")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19276")
            End Try
            Return return_dataset
        End Function


    End Class
End Namespace
