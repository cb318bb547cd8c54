' Wraps named database requests for EAM test queue entries, EAMs, EAM and EAC on-site lists, EAM
' schedules (on EAM, on segment, whole configurations), surveillance configurations and EAC
' schedules on EAMs. Each read builds a pair of name and value arrays whose first entry is the SQL
' connection string from _connectToken. It then hands them with a request name to getList or
' processGetObjectRequest. Writes first rename the DataSet, and usually its first table, to an
' insert, update or delete name, then call insertIntoDB, updateDB or removeFromDB. The data_value
' column is encoded before some writes and decoded after some reads. Error handling differs: the
' EAM, queue and site methods log and return Nothing or False, while the schedule and surveillance
' readers rethrow to the caller.
Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements System.ICloneable

    ''' <summary>
    ''' 2013-04-01
    ''' </summary>
    ''' <param name="task_UUID"></param>
    ''' <param name="eam_UUID"></param>
    ''' <param name="test_type_id"></param>
    ''' <param name="include_task_uuid_list"></param>
    ''' <param name="completed_value"></param>
    ''' <param name="eam_test_queue_type_list"></param>
    ''' <param name="minimum_event_date"></param>
    ''' <param name="maximum_event_date"></param>
    ''' <param name="pending_only"></param>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getEAMTestQueueList(Optional ByVal task_UUID As String = "",
                                           Optional ByVal eam_UUID As String = "",
                                           Optional ByVal test_type_id As String = "",
                                           Optional ByVal include_task_uuid_list As String = "",
                                           Optional ByVal completed_value As String = "",
                                           Optional ByVal eam_test_queue_type_list As String = "",
                                           Optional ByVal minimum_event_date As String = "",
                                           Optional ByVal maximum_event_date As String = "",
                                           Optional ByVal pending_only As String = "",
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet

        ' ds_return starts as Nothing, so a failed request, which the Catch only logs, hands
        ' Nothing back rather than an empty DataSet; callers must check it before touching
        ' Tables(0).
        Dim ds_return As DataSet = Nothing

        ' Request parameter names, matched by index with arg_value, so a new filter needs an entry
        ' at the same position in both arrays. Two names differ from the method's parameters:
        ' completed_value is sent as "completed" and pending_only as "lc_IsPending".
        Dim arg_name() As String = {"sConnectToken",
                          "task_UUID",
                          "eam_UUID",
                          "test_type_id",
                          "include_task_uuid_list",
                          "completed",
                          "eam_test_queue_type_list",
                          "minimum_event_date",
                          "maximum_event_date",
                          "lc_IsPending",
                          "count_only"}

        ' The first value is the connection string matching "sConnectToken". Every filter defaults
        ' to "", and count_only becomes a string through convertCountOnly, the same helper the
        ' other list methods use.
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           task_UUID,
                           eam_UUID,
                           test_type_id,
                           include_task_uuid_list,
                           completed_value,
                           eam_test_queue_type_list,
                           minimum_event_date,
                           maximum_event_date,
                           pending_only,
                           convertCountOnly(count_only)}
        Try
            ' Uses processGetObjectRequest rather than getList, which the EAM and site lists below
            ' use. row_count is passed ByRef, so a value set there reaches the caller's variable.
            ds_return = processGetObjectRequest("getEAMTestQueueTaskListWithMinimumFields",
                                                arg_name,
                                                arg_value,
                                                row_count,
                                                Nothing,
                                                "")

        Catch ex As Exception
            ' The exception is only logged with this tag and does not reach the caller, who
            ' receives Nothing.
            Debug.DisplayError(ex, "Error pdo 19931")
        End Try
        Return ds_return
    End Function

    ''' <summary>
    ''' Saves edited test queue rows. Only rows in the Modified state are sent, so added or deleted
    ''' rows in the same dataset are ignored here; new rows go through createEAMTestQueue and
    ''' deletions through removeEAMTestQueue.
    ''' </summary>
    Public Function editEAMTestQueue(ByRef eam_test_queue_dataset As DataSet,
                                      Optional ByVal selected_site As String = "") As Boolean

        Dim return_value As Boolean = False
        ' GetChanges runs before the Try, so a Nothing argument raises to the caller instead of
        ' returning False. It yields a separate dataset holding only the modified rows, or Nothing
        ' when there are none. The renaming and encoding below therefore act on that copy, not on
        ' the caller's dataset.
        Dim update_dataset As DataSet = eam_test_queue_dataset.GetChanges(DataRowState.Modified)

        Try

            ' With no modified rows nothing is sent, and the method still returns True.
            If Not update_dataset Is Nothing Then
                update_dataset.DataSetName = "update_eam_test_queue"


                ' data_value is encoded on the copy before writing. The schedule readers in this
                ' file decode the same column after reading, so values pass through the matching
                ' helper pair.
                unicodeEncodeDataColumn(update_dataset, "data_value", "")
                updateDB("editEAMTestQueue", update_dataset, False, False, selected_site, True)


            End If

            ' True here means only that no exception was thrown; the result of updateDB is not
            ' inspected.
            return_value = True
        Catch ex As Exception
            return_value = False
        End Try
        Return return_value
    End Function

    ''' <summary>
    ''' Deletes the test queue entries found for one task. If the lookup has no rows, nothing is
    ''' removed and the initial True is returned. If the lookup yields Nothing, reading Tables(0)
    ''' throws, and the Catch logs it and returns False.
    ''' </summary>
    Public Function removeEAMTestQueue(ByVal task_uuid As String) As Boolean
        Dim eam_test_queue_dataset As DataSet = Nothing
        Dim return_value As Boolean = True

        Try
            ' task_uuid is the first positional argument, so it fills getEAMTestQueueList's
            ' task_UUID filter while every other filter stays "".
            eam_test_queue_dataset = getEAMTestQueueList(task_uuid)
            If eam_test_queue_dataset.Tables(0).Rows.Count > 0 Then
                ' The argument is a DataSet, so overload resolution picks
                ' removeEAMTestQueue(DataSet), which renames the fetched rows and deletes them.
                return_value = removeEAMTestQueue(eam_test_queue_dataset)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 20034")
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Deletes the rows of the dataset's first table. When isValidDataset or isValidDatatable
    ''' rejects the input, nothing is sent and the initial True is returned, so a rejected dataset
    ''' counts as success.
    ''' </summary>
    Public Function removeEAMTestQueue(ByRef eam_test_dataset As DataSet) As Boolean
        Dim return_value As Boolean = True

        Try
            If Global.belmemex.util.General.isValidDataset(eam_test_dataset) Then
                If Global.belmemex.util.General.isValidDatatable(eam_test_dataset.Tables(0)) Then
                    ' The renaming acts on the caller's own object, with no copy taken, so
                    ' afterwards the caller's dataset carries the delete_eam_test_queue and
                    ' eam_test_queue names.
                    eam_test_dataset.DataSetName = "delete_eam_test_queue"
                    eam_test_dataset.Tables(0).TableName = "eam_test_queue"
                    return_value = removeFromDB("delete_eam_test_queue", eam_test_dataset)
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 20059")
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Inserts new test queue rows. It renames the caller's dataset and first table in place and
    ''' encodes data_value in place, so the caller's dataset holds encoded values afterwards.
    ''' return_dataset goes to insertIntoDB ByRef. Any exception gives False, without logging.
    ''' </summary>
    Public Function createEAMTestQueue(ByRef incoming_dataset As DataSet,
                                         Optional ByRef return_dataset As DataSet = Nothing) As Boolean

        Dim return_value As Boolean = False

        Try
            incoming_dataset.DataSetName = "insert_eam_test_queue"
            incoming_dataset.Tables(0).TableName = "eam_test_queue"

            unicodeEncodeDataColumn(incoming_dataset, "data_value", "")
            ' The request name repeats the DataSetName set above.
            return_value = insertIntoDB("insert_eam_test_queue", incoming_dataset, return_dataset, "", "", True, 1, "")

        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' 2013-03-24
    ''' get a dataset that contains a list of EAMs based on the given criteria
    ''' all arguments are optional
    ''' if no arguments are given, then all EAMs will be retrieved
    ''' </summary>
    ''' <param name="eam_uuid"></param>
    ''' <param name="serial_number"></param>
    ''' <param name="user_serial_number"></param>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns>dataset that contains list of EAMs</returns>
    Public Function getEAMList(Optional ByVal eam_uuid As String = "",
                                Optional ByVal serial_number As String = "",
                                Optional ByVal user_serial_number As String = "",
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet

        ' Follows the same shape as getEAMTestQueueList: the connection string first, filters as
        ' strings defaulting to "", and the count flag through convertCountOnly. The request goes
        ' through getList, and failures are logged and give Nothing.
        Dim ds_return As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken",
                          "UUID",
                          "serial",
                          "user_serial",
                          "count_only"}

        ' eam_uuid is sent under "UUID", serial_number under "serial" and user_serial_number under
        ' "user_serial".
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           eam_uuid,
                           serial_number,
                           user_serial_number,
                           convertCountOnly(count_only)}
        Try
            ds_return = getList("getEAMList",
                                arg_name,
                                arg_value,
                                row_count,
                                Nothing,
                                "")

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 19355")
        End Try
        Return ds_return
    End Function

    ''' <summary>
    ''' pdo 19303
    ''' 2012-09-01
    ''' </summary>
    ''' <param name="eam_UUID"> pass optional to get all eam_on_site for the given eam </param>
    ''' <param name="site_code"></param>
    ''' <param name="count_only">default false; pass in true to get just a count of the items that </param>
    ''' <param name="row_count"></param>
    ''' <returns>a list of eam on sites</returns>
    Public Function getEAMOnSiteList(Optional ByVal eam_UUID As String = "",
                                     Optional ByVal site_code As String = "",
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
        ' eam_UUID goes out under the name "UUID". Failures are logged with the same tag that
        ' getEAMOnSiteListWithAttachedCount and getEACOnSiteList use, so the tag alone does not
        ' show which of them failed.
        Dim return_dataset As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken",
                          "UUID",
                          "site_code",
                          "count_only"}

        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           eam_UUID,
                           site_code,
                           convertCountOnly(count_only)}
        Try
            return_dataset = getList("getEAMOnSiteList",
                                     arg_name,
                                     arg_value,
                                     row_count,
                                     Nothing,
                                     "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17771")
        End Try

        Return return_dataset
    End Function


    ''' <summary>
    ''' Sends the same request and filters as getEAMOnSiteList, plus ATTACHED_COUNT fixed to "1".
    ''' </summary>
    Public Function getEAMOnSiteListWithAttachedCount(Optional ByVal eam_UUID As String = "",
                                     Optional ByVal site_code As String = "",
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
        Dim return_dataset As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken",
                          "UUID",
                          "site_code",
                          "ATTACHED_COUNT",
                          "count_only"}

        ' "1" sits at the index of ATTACHED_COUNT, before count_only, keeping both arrays aligned.
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           eam_UUID,
                           site_code,
                           "1",
                           convertCountOnly(count_only)}
        Try
            return_dataset = getList("getEAMOnSiteList",
                                     arg_name,
                                     arg_value,
                                     row_count,
                                     Nothing,
                                     "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17771")
        End Try

        Return return_dataset
    End Function

    ''' <summary>
    ''' This function returns a list of eam that contains all columns
    ''' All data_values are empty and a row is added for all valid properties
    ''' </summary>
    ''' <returns></returns>
    Public Function getEAMTemplate() As DataSet
        ' Reuses the getEAMList request with only the connection string and structure_only set to
        ' "1"; none of the filters and no count_only are sent.
        Dim return_dataset As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken", "structure_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString, "1"}
        Try
            ' A local for the ByRef count parameter to write into; the caller of the template gets
            ' no count.
            Dim row_count As String = ""

            return_dataset = getList("getEAMList",
                               arg_name,
                               arg_value,
                               row_count,
                               Nothing,
                               "")

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 19412")
        End Try
        Return return_dataset
    End Function

    ''' <summary>
    ''' This function returns a list of eam history that contains all columns
    ''' All data_values are empty and a row is added for all valid properties
    ''' </summary>
    ''' <returns></returns>
    Public Function getEAMHistoryTemplate() As DataSet
        ' Same pattern as getEAMTemplate but with the getEAMHistoryTemplate request, after which
        ' the data_value column is rebuilt.
        Dim return_dataset As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken", "structure_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString, "1"}
        Try
            Dim row_count As String = ""

            return_dataset = getList("getEAMHistoryTemplate",
                               arg_name,
                               arg_value,
                               row_count,
                               Nothing,
                               "")
            ' Replaces any data_value column the request returned with a fresh String column.
            ' Passing False leaves the new cells as DBNull rather than "". This runs inside the
            ' Try, so if getList gave Nothing, the exception is logged and Nothing is returned.
            createNewStringColumn(return_dataset, "data_value", False)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 19428")
        End Try
        Return return_dataset
    End Function

    ''' <summary>
    ''' Adds a String column to the first table only. An existing column of that name is removed
    ''' first, discarding its values and type, so the new column always ends up last. Example:
    ''' columns a, data_value, b become a, b, data_value, with data_value empty.
    ''' </summary>
    Private Sub createNewStringColumn(ByRef incoming_dataset As DataSet,
                                       ByVal new_column_name As String,
                                       Optional ByVal set_columns_as_empty As Boolean = False)
        If incoming_dataset.Tables(0).Columns.Contains(new_column_name) Then
            incoming_dataset.Tables(0).Columns.Remove(new_column_name)
        End If

        Dim history_column As New DataColumn(new_column_name)
        history_column.DataType = System.Type.GetType("System.String")
        incoming_dataset.Tables(0).Columns.Add(history_column)

        ' When True, each existing row gets "", so readers see empty strings instead of DBNull.
        ' Rows added later still start as DBNull, the column's default.
        If set_columns_as_empty Then
            For Each new_row As DataRow In incoming_dataset.Tables(0).Rows
                new_row.Item(new_column_name) = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' pdo 20055
    ''' 2012-08-17
    ''' </summary>
    ''' <param name="eac_UUID"> pass optional to get all eac_on_site for the given eac </param>
    ''' <param name="site_code"></param>
    ''' <param name="count_only">default false; pass in true to get just a count of the items that </param>
    ''' <param name="row_count"></param>
    ''' <returns>a list of eac on sites</returns>
    Public Function getEACOnSiteList(Optional ByVal eac_UUID As String = "",
                                     Optional ByVal site_code As String = "",
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
        ' eac_UUID is sent under "eac_UUID", and the request name used is "getEACOnSiteTemplate".
        ' Failures are logged and give Nothing.
        Dim return_dataset As DataSet = Nothing

        Dim arg_name() As String = {"sConnectToken",
                          "eac_UUID",
                          "site_code",
                          "count_only"}

        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           eac_UUID,
                           site_code,
                           convertCountOnly(count_only)}
        Try
            return_dataset = getList("getEACOnSiteTemplate",
                                     arg_name,
                                     arg_value,
                                     row_count,
                                     Nothing,
                                     "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17771")
        End Try

        Return return_dataset
    End Function

    ''' <summary>
    ''' removes the given eac_on_site
    ''' </summary>
    ''' <param name="eac_on_site_dataset">dataset that holds the given eac_on_site</param>
    ''' <returns>true if successful, false otherwise</returns>
    Public Function removeEACOnSite(ByRef eac_on_site_dataset As DataSet) As Boolean
        ' Unlike removeEAMTestQueue(DataSet), this neither validates nor renames the dataset; it
        ' passes it unchanged to removeFromDB. An exception is logged and gives False.
        Dim return_value As Boolean = False

        Try
            return_value = removeFromDB("removeEACOnSite", eac_on_site_dataset)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18391")
            return_value = False
        End Try
        Return return_value
    End Function


    ''' <summary>
    ''' get the eam_schedule that contains the given schedule_config_UUID and the given eam_UUID
    ''' </summary>
    ''' <param name="schedule_config_UUID"></param>
    ''' <param name="eam_UUID"></param>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getEAMSchedule(Optional ByVal schedule_config_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
        ' The schedule configuration id is sent under "sched_config_UUID" and the EAM id under
        ' "eam_UUID".
        Dim arg_name() As String = {"sConnectToken",
                          "sched_config_UUID",
                          "eam_UUID",
                          "count_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           schedule_config_UUID,
                           eam_UUID,
                           convertCountOnly(count_only)}
        Try
            Dim eam_schedule_dataset As New DataSet
            eam_schedule_dataset = getList("getEAMSchedule",
                                               arg_name,
                                               arg_value,
                                               row_count,
                                               Nothing,
                                               "")

            ' Decodes data_value in place before returning, the reverse of the encoding done in
            ' createEAMSchedule.
            unicodeDecodeDataColumn(eam_schedule_dataset, "data_value", "")
            Return eam_schedule_dataset
        Catch ex As Exception
            ' Unlike the list methods above, which log and return Nothing, the schedule readers
            ' rethrow, so callers must handle exceptions themselves.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 2011-12-11
    ''' </summary>
    ''' <returns></returns>
    Public Function removeFloatingEAMSchedules()
        ' There is no As clause, so the result is typed Object and callers receive a boxed
        ' Boolean. It is True when nothing floating is found or removeEAMSchedule succeeds. It is
        ' False when any step throws, including a rethrow from getFloatingEAMSchedule; nothing is
        ' logged at this level.
        Dim return_value As Boolean = False
        Dim eam_schedules_dataset As DataSet
        Dim row_count As String = ""

        Try
            ' count_only is False so that rows come back rather than a count, because the fetched
            ' rows themselves are passed on for deletion.
            eam_schedules_dataset = getFloatingEAMSchedule(False, row_count)
            If eam_schedules_dataset.Tables(0).Rows.Count > 0 Then
                return_value = removeEAMSchedule(eam_schedules_dataset)
            Else
                ' An empty result counts as success, since there was nothing to remove.
                return_value = True
            End If

        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function


    ''' <summary>
    ''' get the eam_schedule that is floating and whose schedule_config_uuid does not exist in eam_schedule_configuration
    ''' </summary>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getFloatingEAMSchedule(Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
        ' Uses the same getEAMSchedule request as getEAMSchedule, but sends get_floating set to
        ' "1" instead of schedule or EAM filters.
        Dim arg_name() As String = {"sConnectToken",
                          "get_floating",
                          "count_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           "1",
                           convertCountOnly(count_only)}
        Try
            Dim eam_schedule_dataset As New DataSet
            eam_schedule_dataset = getList("getEAMSchedule",
                                               arg_name,
                                               arg_value,
                                               row_count,
                                               Nothing,
                                               "")

            unicodeDecodeDataColumn(eam_schedule_dataset, "data_value", "")
            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' A structure-only variant of getEAMSchedule that decodes data_value like the other
    ''' getEAMSchedule readers.
    ''' </summary>
    Public Function getEAMScheduleTemplate() As DataSet
        Dim arg_name() As String = {"sConnectToken", _
                          "STRUCTURE_ONLY"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString, _
                           "1"}
        Try
            Dim eam_schedule_dataset As New DataSet

            ' The literal "" given for the ByRef row_count makes VB pass a temporary, so any count
            ' written there is dropped.
            eam_schedule_dataset = getList("getEAMSchedule", _
                                               arg_name, _
                                               arg_value, _
                                               "", _
                                               Nothing, _
                                               "")
            unicodeDecodeDataColumn(eam_schedule_dataset, "data_value", "")

            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Follows the same structure-only pattern for the getEAMScheduleOnEAM request, without a
    ''' data_value decode; getEAMScheduleConfigurationTemplate merges its result.
    ''' </summary>
    Public Function getEAMScheduleOnEAMTemplate() As DataSet
        Dim arg_name() As String = {"sConnectToken", _
                          "STRUCTURE_ONLY"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString, _
                           "1"}
        Try
            Dim eam_schedule_dataset As New DataSet

            eam_schedule_dataset = getList("getEAMScheduleOnEAM", _
                                               arg_name, _
                                               arg_value, _
                                               "", _
                                               Nothing, _
                                               "")

            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Follows the same structure-only pattern for the getEAMScheduleOnSegment request, also
    ''' without decoding; it is merged last by getEAMScheduleConfigurationTemplate.
    ''' </summary>
    Public Function getEAMScheduleOnSegmentTemplate() As DataSet
        Dim arg_name() As String = {"sConnectToken", _
                          "STRUCTURE_ONLY"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString, _
                           "1"}
        Try
            Dim eam_schedule_dataset As New DataSet

            eam_schedule_dataset = getList("getEAMScheduleOnSegment", _
                                               arg_name, _
                                               arg_value, _
                                               "", _
                                               Nothing, _
                                               "")

            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' get the eam_schedule_on_segment that contains the given schedule_config_uuid and the given segment_UUID
    ''' </summary>
    ''' <param name="schedule_config_UUID"></param>
    ''' <param name="segment_UUID"></param>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getEAMScheduleOnSegment(Optional ByVal schedule_config_UUID As String = "",
                                        Optional ByVal segment_UUID As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
        ' Filters by schedule configuration and segment through getList and returns data_value
        ' exactly as received. getEAMScheduleOnSegmentWithDataValue is the variant that decodes
        ' it.
        Dim arg_name() As String = {"sConnectToken",
                          "sched_config_UUID",
                          "segment_UUID",
                          "count_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           schedule_config_UUID,
                           segment_UUID,
                           convertCountOnly(count_only)}
        Try
            Dim eam_schedule_dataset As New DataSet

            eam_schedule_dataset = getList("getEAMScheduleOnSegment",
                                               arg_name,
                                               arg_value,
                                               row_count,
                                               Nothing,
                                               "")

            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' get the eam_schedule_on_segment that contains the given schedule_config_uuid and the given segment_UUID
    ''' </summary>
    ''' <param name="schedule_config_UUID"></param>
    ''' <param name="segment_UUID"></param>
    ''' <param name="count_only"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getEAMScheduleOnSegmentWithDataValue(Optional ByVal schedule_config_UUID As String = "",
                                        Optional ByVal segment_UUID As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
        Dim arg_name() As String = {"sConnectToken",
                          "sched_config_UUID",
                          "segment_UUID",
                          "count_only"}
        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           schedule_config_UUID,
                           segment_UUID,
                           convertCountOnly(count_only)}
        Try
            Dim eam_schedule_dataset As New DataSet

            ' Sends the same argument arrays as getEAMScheduleOnSegment, but through
            ' processGetObjectRequest under a different request name.
            eam_schedule_dataset = processGetObjectRequest("getEAMScheduleOnSegmentWithDataValue",
                                               arg_name,
                                               arg_value,
                                               row_count,
                                               Nothing,
                                               "")

            ' Decodes data_value in place, which getEAMScheduleOnSegment does not do.
            unicodeDecodeDataColumn(eam_schedule_dataset, "data_value", "")

            Return eam_schedule_dataset
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds one dataset holding the schedule, schedule-on-EAM and schedule-on-segment structures,
    ''' so a whole configuration can be described together. Any failure, including a Nothing
    ''' template, is rethrown to the caller.
    ''' </summary>
    Public Function getEAMScheduleConfigurationTemplate() As DataSet

        Try
            Dim eam_schedule_configuration_dataset As New DataSet
            ' The schedule template becomes the base object. Each Merge below adds the tables
            ' whose names are new and combines schema and rows where table names match.
            eam_schedule_configuration_dataset = getEAMScheduleTemplate()
            eam_schedule_configuration_dataset.Merge(getEAMScheduleOnEAMTemplate())
            eam_schedule_configuration_dataset.Merge(getEAMScheduleOnSegmentTemplate())

            Return eam_schedule_configuration_dataset
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserts a whole configuration in one request. Only DataSetName is changed and table names
    ''' are kept, unlike createEAMSchedule, which renames Tables(0); so a dataset with several
    ''' tables keeps each table's name. data_value is encoded in place first.
    ''' </summary>
    Public Function createEAMScheduleConfiguration(ByVal incoming_dataset As DataSet,
                                       Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        Dim return_value As Boolean = False

        Try
            incoming_dataset.DataSetName = "insert_eam_schedule_configuration"
            unicodeEncodeDataColumn(incoming_dataset, "data_value", "")
            ' The request name here is "createEAMScheduleConfiguration", while the DataSetName set
            ' above is "insert_eam_schedule_configuration". Most inserts in this file use the same
            ' string for both.
            return_value = insertIntoDB("createEAMScheduleConfiguration",
                                        incoming_dataset,
                                        return_dataset,
                                        "",
                                        "",
                                        True,
                                        1,
                                        "")

        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Inserts schedule rows. The dataset is ByVal, but only the reference is copied, so the
    ''' renaming and the in-place data_value encoding are visible in the caller's dataset
    ''' afterwards. Any exception gives False without logging.
    ''' </summary>
    Public Function createEAMSchedule(ByVal incoming_dataset As DataSet,
                                       Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        Dim return_value As Boolean = False

        Try
            incoming_dataset.DataSetName = "insert_eam_schedule"
            incoming_dataset.Tables(0).TableName = "eam_schedule"
            unicodeEncodeDataColumn(incoming_dataset, "data_value", "")
            return_value = insertIntoDB("insert_eam_schedule",
                                        incoming_dataset,
                                        return_dataset,
                                        "",
                                        "",
                                        True,
                                        1,
                                        "")

        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' pdo 18846 cannot retrieve table name in approved method name
    ''' Note this method exists so that we know that a dataset is necessary to call process_insert_dataset
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_dataset"></param>
    ''' <returns></returns>
    Public Function createEAMScheduleOnEAM(ByVal incoming_dataset As DataSet,
                                           Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        ' Works like createEAMSchedule for the schedule-on-EAM rows, renaming the first table to
        ' eam_schedule_on_eam, but data_value is not encoded here.
        Dim return_value As Boolean = False

        Try
            incoming_dataset.DataSetName = "insert_eam_schedule_on_eam"
            incoming_dataset.Tables(0).TableName = "eam_schedule_on_eam"
            return_value = insertIntoDB("insert_eam_schedule_on_eam", incoming_dataset, return_dataset, "", "", True, 1, "")

        Catch ex As Exception
            return_value = False
        End Try
        Return return_value
    End Function

    ''' <summary>
    ''' pdo 18855
    ''' Note this method exists so that we know that a dataset is necessary to call process_insert_dataset
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_dataset"></param>
    ''' <returns></returns>
    Public Function createEAMScheduleOnSegment(ByVal incoming_dataset As DataSet,
                                                Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        ' Works like createEAMScheduleOnEAM for the segment rows. The first table is renamed to
        ' eam_schedule_on_segment, with no data_value encoding.
        Dim return_value As Boolean = False
        Try
            incoming_dataset.DataSetName = "insert_eam_schedule_on_segment"
            incoming_dataset.Tables(0).TableName = "eam_schedule_on_segment"
            return_value = insertIntoDB("insert_eam_schedule_on_segment", incoming_dataset, return_dataset, "", "", True, 1, "")
        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Passes the dataset unchanged to removeFromDB and returns its result; an exception is logged
    ''' and gives False. removeFloatingEAMSchedules feeds it the rows it fetched.
    ''' </summary>
    Public Function removeEAMSchedule(ByRef eam_schedule_dataset As DataSet) As Boolean
        Dim return_value As Boolean = False

        Try

            return_value = removeFromDB("removeEAMSchedule", eam_schedule_dataset)

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18958")
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Works like removeEAMSchedule for schedule-on-segment rows, with its own log tag.
    ''' </summary>
    Public Function removeEAMScheduleOnSegment(ByRef eam_schedule_on_segment_dataset As DataSet) As Boolean
        Dim return_value As Boolean = False

        Try

            return_value = removeFromDB("removeEAMScheduleOnSegment", eam_schedule_on_segment_dataset)

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 20559")
            return_value = False
        End Try
        Return return_value
    End Function


    ''' <summary>
    ''' Both flags go through convertCountOnly, so structure_only is encoded the same way as
    ''' count_only. Results are returned without decoding, and exceptions are rethrown.
    ''' </summary>
    Public Function getEAMSurveillanceConfiguration(Optional ByVal schedule_config_UUID As String = "",
                                                    Optional ByVal sched_config_section_uuid As String = "",
                                   Optional ByVal eam_UUID As String = "",
                                   Optional ByVal structure_only As Boolean = False,
                                   Optional ByVal count_only As Boolean = False,
                                   Optional ByRef row_count As String = "") As DataSet
        Dim arg_name() As String = {"sConnectToken",
                          "sched_config_UUID",
                          "sched_config_section_uuid",
                          "eam_UUID",
                          "structure_only",
                          "count_only"}

        Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                           schedule_config_UUID,
                           sched_config_section_uuid,
                           eam_UUID,
                           convertCountOnly(structure_only),
                           convertCountOnly(count_only)}

        Try
            Dim eam_schedule_surveillance_dataset As New DataSet

            eam_schedule_surveillance_dataset = getList("getEAMSurveillanceConfiguration",
                                                                arg_name,
                                                                arg_value,
                                                                row_count,
                                                                Nothing,
                                                                "")

            Return eam_schedule_surveillance_dataset
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Passes the dataset as given, with no renaming and no data_value encoding, unlike the
    ''' schedule inserts. Any exception gives False without logging.
    ''' </summary>
    Public Function createEAMSurveillanceConfiguration(ByVal incoming_dataset As DataSet,
                                                 Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        Dim return_value As Boolean = False

        Try
            return_value = insertIntoDB("createEAMSurveillanceConfiguration", incoming_dataset, return_dataset, "", "", True, 1, "")

        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    Public Function editEAMSurveillanceConfiguration(ByVal incoming_dataset As DataSet,
                                                     Optional ByVal selected_site As String = "") As Boolean
        Dim return_value As Boolean = False
        ' GetChanges runs before the Try, so a Nothing argument raises to the caller. The result
        ' is a copy holding only the modified rows, or Nothing when there are none.
        Dim update_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Modified)
        Try
            ' The third updateDB argument is True here, while editEAMTestQueue passes False, and
            ' data_value is not encoded. The result of updateDB is ignored; True means only that
            ' no exception occurred.
            updateDB("editEAMSurveillanceConfiguration", update_dataset, True, False, selected_site, True)
            return_value = True
        Catch ex As Exception
            return_value = False
        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' Returns removeFromDB's own result, and exceptions are rethrown to the caller.
    ''' </summary>
    Public Function removeEAMSurveillanceConfiguration(ByVal eam_surveillance_configuration_dataset As DataSet) As Boolean

        Try
            Return removeFromDB("removeEAMSurveillanceConfiguration",
                                eam_surveillance_configuration_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' 2018-10-25
    ''' </summary>
    ''' <param name="eac_uuid"></param>
    ''' <param name="eam_uuid"></param>
    ''' <param name="count_only">default false; pass in true to get just a count of the items that </param>
    ''' <param name="row_count"></param>
    ''' <returns>a list of eac schedules on eams</returns>
    Public Function getEACScheduleOnEAMListNoDataValue(ByVal eac_uuid As String,
                                     Optional ByVal eam_uuid As String = "",
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
        ' eac_uuid is the only required filter among the list methods here, and include_data_value
        ' is fixed to "0". The whole body sits in the Try, and exceptions are rethrown.
        Try
            Dim arg_name() As String = {"sConnectToken",
                              "eac_uuid",
                              "eam_uuid",
                              "include_data_value",
                              "count_only"}

            Dim arg_value() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                               eac_uuid,
                               eam_uuid,
                               "0",
                               convertCountOnly(count_only)}

            ' Uses processGetObjectRequest, and row_count is passed ByRef so a count set there
            ' reaches the caller.
            Dim eac_on_eam_dataset As DataSet = processGetObjectRequest("getEACScheduleOnEAMList",
                                     arg_name,
                                     arg_value,
                                     row_count,
                                     Nothing,
                                     "")

            Return eac_on_eam_dataset
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
End Namespace
