' Wraps named server requests for time series data behind typed methods: an upload queue (read,
' read the next entry, insert, remove), a test lookup, a data table template and insert, and a
' family of series reads grouped by minute, hour, day or week. Every read builds two parallel
' string arrays, with argument names in argList and values in paramList matched by index, and
' hands them with a request name to getList or processGetObjectRequest. Queue, test and template
' calls authenticate with _connectToken, while the series reads and the first and last event reads
' use _TSDconnectToken, so each token must be set before the calls that use it. Failures are
' mostly absorbed: reads return Nothing and inserts return False. Only the queue removal lets an
' exception reach the caller.
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region "Time Series Data Queue"

    ''' <summary>
    ''' Sends the queue request with only structure_only set and no asset, event or test filter.
    ''' row_count is a local here, so any count getList reports is dropped, and any exception gives
    ''' Nothing instead of reaching the caller.
    ''' </summary>
    Function getTimeSeriesUploadQueueTemplate() As DataSet
        Dim ds_result As DataSet
        Dim row_count As String = ""
        ' Dim argList(2) declares indexes 0 to 2, three slots, which matches the three names
        ' filled in below; paramList must have the same size.
        Dim argList(2) As String
        Dim paramList(2) As String

        argList(0) = "sConnectToken"
        argList(1) = "structure_only"
        argList(2) = "count_only"

        paramList(0) = _connectToken.GetSqlAuthenticationConnectionString()
        ' The Integers 1 and 0 are assigned into a String array, so implicit conversion sends them
        ' as the text "1" and "0".
        paramList(1) = 1
        paramList(2) = 0

        Try
            ' All three queue reads use the same request name, getTimeSeriesUploadQueue. They
            ' differ only in the argument names and values they send.
            ds_result = getList("getTimeSeriesUploadQueue", argList, paramList, row_count)
        Catch ex As Exception
            ds_result = Nothing
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Filtered queue read: the three filters are forwarded as strings exactly as given, with no
    ''' check for empty or Nothing. row_count is ByRef and passed straight to getList, so the caller
    ''' sees whatever getList writes there. On an exception the method returns Nothing and row_count
    ''' keeps whatever value it held at that moment.
    ''' </summary>
    Function getTimeSeriesUploadQueue(ByVal asset_UUID As String, ByVal gmt_event As String, ByVal test_type_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet

        ' The name at index i labels the value at index i, so adding a filter means growing both
        ' arrays by one and filling the same new index in each.
        Dim argList(4) As String
        Dim paramList(4) As String

        argList(0) = "sConnectToken"
        argList(1) = "asset_UUID"
        argList(2) = "gmt_event"
        argList(3) = "test_type_id"
        argList(4) = "count_only"

        paramList(0) = _connectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = asset_UUID
        paramList(2) = gmt_event
        paramList(3) = test_type_id
        ' The Boolean goes through convertCountOnly, whereas the template and next-entry reads
        ' send a literal 0 in this slot.
        paramList(4) = convertCountOnly(count_only)

        Try
            ds_result = getList("getTimeSeriesUploadQueue", argList, paramList, row_count)
        Catch ex As Exception
            ds_result = Nothing
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Identical to getTimeSeriesUploadQueueTemplate except that the second argument is named
    ''' get_top_result instead of structure_only; it is set to 1 and count_only to 0. row_count is
    ''' again local and discarded.
    ''' </summary>
    Function getNextTimeSeriesUploadQueue() As DataSet
        Dim ds_result As DataSet
        Dim row_count As String = ""
        Dim argList(2) As String
        Dim paramList(2) As String

        argList(0) = "sConnectToken"
        argList(1) = "get_top_result"
        argList(2) = "count_only"

        paramList(0) = _connectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = 1
        paramList(2) = 0

        Try
            ds_result = getList("getTimeSeriesUploadQueue", argList, paramList, row_count)
        Catch ex As Exception
            ds_result = Nothing
        End Try
        Return ds_result
    End Function


    ''' <summary>
    ''' Returns True only when the table check passes and the insert reports success. Exceptions are
    ''' logged and give False.
    ''' </summary>
    Function createTimeSeriesUploadQueue(ByRef incoming_dataset As DataSet) As Boolean
        Dim success As Boolean = False
        ' ds is a second reference to the caller's DataSet, not a copy, so anything insertIntoDB
        ' changes on it is visible to the caller.
        Dim ds As DataSet = incoming_dataset
        Try
            ' The DataSet must hold a valid table named q_belmemex_time_series_upload_queue.
            ' Otherwise insertIntoDB is never called and success keeps its initial False.
            If General.isValidDatatable(ds, "q_belmemex_time_series_upload_queue") Then
                success = insertIntoDB("createTimeSeriesUploadQueue", ds)
            End If
        Catch ex As Exception
            ' The error is only logged, so the caller gets the same False as for a failed table
            ' check and cannot tell the two cases apart from the return value.
            Debug.DisplayError(ex, "Error pdo createTimeSeriesUploadQueue")
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Deletes queue rows described by the caller's DataSet and returns removeFromDB's result.
    ''' Unlike the other methods here, failures are rethrown, so callers must be ready for
    ''' exceptions rather than a False.
    ''' </summary>
    Function removeTimeSeriesUploadQueue(ByRef incoming_dataset As DataSet) As Boolean
        Dim success As Boolean
        Try
            With incoming_dataset
                ' DataSetName is overwritten on the caller's own object before removeFromDB
                ' receives it. The caller's DataSet keeps the name delete_time_series_upload_queue
                ' afterwards, even when removeFromDB then fails. A Nothing DataSet raises a
                ' NullReferenceException here, which the Catch rethrows.
                .DataSetName = "delete_time_series_upload_queue"
            End With
            success = removeFromDB("removeTimeSeriesUploadQueue", incoming_dataset)
        Catch ex As Exception
            Throw ex
        End Try

        Return success
    End Function

#End Region

    ''' <summary>
    ''' Reads through getTestForTimeSeriesData for one asset, event and test type, limited by a
    ''' comma-separated id list that goes out as a single string. The built-in default list is sent
    ''' unless the caller passes its own. count_only is fixed at 0 and row_count is local, so any
    ''' count is discarded, and exceptions give Nothing.
    ''' </summary>
    Function getTestForTimeSeriesData(ByVal asset_UUID As String, ByVal gmt_event As String, ByVal test_type_id As String, Optional ByVal belmemex_mloc_type_id_list As String = "6,9,19,82,59,110,27,70,109,2,158") As DataSet
        Dim ds_result As DataSet

        Dim row_count As String = ""
        Dim argList(5) As String
        Dim paramList(5) As String

        argList(0) = "sConnectToken"
        argList(1) = "asset_UUID"
        argList(2) = "gmt_event"
        argList(3) = "test_type_id"
        argList(4) = "belmemex_mloc_type_id_list"
        argList(5) = "count_only"

        paramList(0) = _connectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = asset_UUID
        paramList(2) = gmt_event
        paramList(3) = test_type_id
        ' The list is forwarded unchanged; nothing here splits, trims or validates it, so its
        ' format must already suit the request.
        paramList(4) = belmemex_mloc_type_id_list
        paramList(5) = 0

        Try
            ds_result = getList("getTestForTimeSeriesData", argList, paramList, row_count)
        Catch ex As Exception
            ds_result = Nothing
        End Try
        Return ds_result
    End Function

#Region "Time Series Data"

#Region ".getTimeSeriesDataTemplate"
    ''' <summary>
    ''' Fetches the time series data table layout with structure_only "1", using
    ''' processGetObjectRequest instead of getList. error_string is ByRef with a default of Nothing
    ''' and is written only when it is not Nothing. A caller who wants the message must therefore
    ''' pass an initialised variable, for example "", which then receives ex.Message on failure.
    ''' </summary>
    Function getTimeSeriesDataTemplate(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef error_string As String = Nothing) As DataSet
        Dim ds_result As DataSet
        Dim argList(2) As String
        Dim paramList(2) As String

        argList(0) = "sConnectToken"
        argList(1) = "structure_only"
        argList(2) = "count_only"

        paramList(0) = _connectToken.GetSqlAuthenticationConnectionString()
        ' structure_only is the string "1" here rather than the Integer used in the queue
        ' template, but the text sent is the same.
        paramList(1) = "1"
        paramList(2) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataTable", argList, paramList, row_count)
        Catch ex As Exception
            If error_string IsNot Nothing Then
                error_string = ex.Message
            End If
            ds_result = Nothing
        End Try
        Return ds_result
    End Function

#End Region

#Region ".createTimeSeriesData"
    ''' <summary>
    ''' Inserts the caller's rows only when the DataSet holds a valid q_belmemex_time_series_data
    ''' table; otherwise it returns False without calling insertIntoDB. Exceptions are not logged
    ''' here. Their message is copied into error_string only when the caller passed a non-Nothing
    ''' string, and the method returns False.
    ''' </summary>
    Function createTimeSeriesData(ByRef incoming_dataset As DataSet, Optional ByRef error_string As String = Nothing) As Boolean
        Dim success As Boolean = False
        Dim ds As DataSet = incoming_dataset
        Try
            If General.isValidDatatable(ds, "q_belmemex_time_series_data") Then
                success = insertIntoDB("createTimeSeriesData", ds)
            End If
        Catch ex As Exception
            If error_string IsNot Nothing Then
                error_string = ex.Message
            End If
        End Try
        Return success
    End Function

#End Region

#End Region

#Region "temp_belmemex_time_series_minutes"
    ''' <summary>
    ''' Minute-level read of recent data filtered by asset, segment, section, test type and
    ''' belmemex_mloc_type_id. hours goes out as function_interface_val, and minutes goes out as
    ''' interval_value with interval_type "minute". For example, hours 4 and minutes 15 send "4" and
    ''' "15". use_last_gmt_event is fixed at "0", and the timezone offset defaults to "0".
    ''' </summary>
    Function getRecentSeriesByMinutes(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal hours As Integer, ByVal minutes As Integer, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        ' Every series read sends the same fourteen argument names except the event slot, which is
        ' use_last_gmt_event, last_gmt_event or start_gmt_event. Indexes 0 to 13 must stay paired
        ' between the two arrays.
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "interval_type"
        argList(10) = "interval_value"
        argList(11) = "use_last_gmt_event"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        ' Series requests authenticate with _TSDconnectToken, not the _connectToken used by the
        ' queue, test and template calls.
        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "3"
        ' hours and minutes are Integers converted implicitly to text, and zero or negative values
        ' are passed on unchecked.
        paramList(2) = hours
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = "minute"
        paramList(10) = minutes
        paramList(11) = "0"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            ' Every series read logs under the same tag, "Error pdo 23155", so the log does not
            ' say which method failed. ds_result stays Nothing from its declaration, and that is
            ' what gets returned.
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

#End Region        ' temp_belmemex_time_series_minutes

#Region "temp_belmemex_time_series_hours"
    ''' <summary>
    ''' Sends asset_uuid and segment_uuid to getTimeSeriesLastGMTEvent on the series connection.
    ''' Errors are logged under this method's own name and give Nothing, and row_count is passed
    ''' through ByRef.
    ''' </summary>
    Function getLastGMTEvent(ByVal asset_uuid As String, ByVal segment_uuid As String, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(2) As String
        Dim paramList(2) As String

        argList(0) = "sConnectToken"
        argList(1) = "asset_uuid"
        argList(2) = "segment_uuid"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = asset_uuid
        paramList(2) = segment_uuid

        Try
            ds_result = processGetObjectRequest("getTimeSeriesLastGMTEvent", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo getLastGMTEvent")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Same shape as getLastGMTEvent but calls getTimeSeriesFirstGMTEvent: same two filters, same
    ''' token, Nothing on error.
    ''' </summary>
    Function getFirstGMTEvent(ByVal asset_uuid As String, ByVal segment_uuid As String, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(2) As String
        Dim paramList(2) As String

        argList(0) = "sConnectToken"
        argList(1) = "asset_uuid"
        argList(2) = "segment_uuid"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = asset_uuid
        paramList(2) = segment_uuid

        Try
            ds_result = processGetObjectRequest("getTimeSeriesFirstGMTEvent", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo getFirstGMTEvent")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Same minute-level request as getRecentSeriesByMinutes, except that slot 11 carries the
    ''' caller's last_gmt_event under that name instead of a fixed use_last_gmt_event of "0". The
    ''' event string is forwarded unchanged with no format or Nothing check, so it must already be
    ''' in the form the request expects.
    ''' </summary>
    Function getPreviousSeriesByMinutes(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal hours As Integer, ByVal minutes As Integer, ByVal last_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "interval_type"
        argList(10) = "interval_value"
        argList(11) = "last_gmt_event"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "3"
        paramList(2) = hours
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = "minute"
        paramList(10) = minutes
        paramList(11) = last_gmt_event
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Same minute-level request as getPreviousSeriesByMinutes, but the caller's first_gmt_event is
    ''' sent under the argument name start_gmt_event. The parameter name and the argument name
    ''' therefore differ.
    ''' </summary>
    Function getNewerSeriesByMinutes(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal hours As Integer, ByVal minutes As Integer, ByVal first_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "interval_type"
        argList(10) = "interval_value"
        argList(11) = "start_gmt_event"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "3"
        paramList(2) = hours
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = "minute"
        paramList(10) = minutes
        paramList(11) = first_gmt_event
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function
#End Region        ' temp_belmemex_time_series_hours

#Region "temp_belmemex_time_series_hours"
    ''' <summary>
    ''' Hour-level recent read: function_interface is "0", days goes out as function_interface_val,
    ''' and hours as interval_value with interval_type "hour". For example, days 2 and hours 6 send
    ''' "2" and "6". As in the minute version, use_last_gmt_event is fixed at "0".
    ''' </summary>
    Function getRecentSeriesByHours(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal hours As Integer, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "interval_type"
        argList(10) = "interval_value"
        argList(11) = "use_last_gmt_event"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = "hour"
        paramList(10) = hours
        paramList(11) = "0"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Hour-level read anchored at last_gmt_event. The anchor sits at slot 9, before interval_type
    ''' and interval_value, whereas the minute variants put it at slot 11. Because both arrays share
    ''' the same order, each name still lines up with its value.
    ''' </summary>
    Function getPreviousSeriesByHours(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal hours As Integer, ByVal last_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "last_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = last_gmt_event
        paramList(10) = "hour"
        paramList(11) = hours
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Hour-level read anchored at first_gmt_event, sent as start_gmt_event in slot 9. Days and
    ''' hours map the same way as in getRecentSeriesByHours.
    ''' </summary>
    Function getNewerSeriesByHours(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal hours As Integer, ByVal first_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "start_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = first_gmt_event
        paramList(10) = "hour"
        paramList(11) = hours
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function
#End Region        ' temp_belmemex_time_series_hours

#Region "temp_belmemex_time_series_weeks"
    ''' <summary>
    ''' Weekly read: weeks goes out as function_interface_val, interval_type is "week", and
    ''' interval_value is fixed at "1". The caller's last_gmt_event is sent under start_gmt_event,
    ''' the name the other Newer methods use. The timezone offset defaults to "-1" here instead of
    ''' the "0" used by the minute, hour and day reads, so callers who omit it send a different
    ''' value.
    ''' </summary>
    Function getNewerSeriesByWeeks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal weeks As Integer, ByVal last_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "-1", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "start_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        ' Weekly reads are the only ones that send function_interface "1"; minute reads send "3",
        ' and hour and day reads send "0".
        paramList(1) = "1"
        paramList(2) = weeks
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = last_gmt_event
        paramList(10) = "week"
        paramList(11) = "1"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function
#End Region        ' temp_belmemex_time_series_weeks

#Region "temp_belmemex_time_series_days"
    ''' <summary>
    ''' Day-level recent read: function_interface "0", days as function_interface_val, and
    ''' interval_type "day" with interval_value fixed at "1", so no separate interval size is taken.
    ''' For example, days 7 sends "7" together with interval_value "1". use_last_gmt_event is fixed
    ''' at "0".
    ''' </summary>
    Function getRecentSeriesByDays(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "interval_type"
        argList(10) = "interval_value"
        argList(11) = "use_last_gmt_event"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = "day"
        paramList(10) = "1"
        paramList(11) = "0"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Day-level read anchored at last_gmt_event in slot 9, using the same fixed "day" and "1"
    ''' interval as getRecentSeriesByDays.
    ''' </summary>
    Function getPreviousSeriesByDays(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal last_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "last_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = last_gmt_event
        paramList(10) = "day"
        paramList(11) = "1"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

    ''' <summary>
    ''' Day-level read anchored at first_gmt_event, sent as start_gmt_event in slot 9, with the same
    ''' fixed one-"day" interval.
    ''' </summary>
    Function getNewerSeriesByDays(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal days As Integer, ByVal first_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "start_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "0"
        paramList(2) = days
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = first_gmt_event
        paramList(10) = "day"
        paramList(11) = "1"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function
#End Region        ' temp_belmemex_time_series_days

#Region "temp_belmemex_time_series_weeks"
    ''' <summary>
    ''' Weekly read anchored at last_gmt_event and sent under that same name, with
    ''' function_interface "1", interval_value "1" and the same "-1" timezone default. Its only
    ''' difference from getNewerSeriesByWeeks is the name of that anchor argument.
    ''' </summary>
    Function getPreviousSeriesByWeeks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As String, ByVal weeks As Integer, ByVal last_gmt_event As String, ByVal aggregate_function As Integer, Optional ByVal timezone_offset_in_minutes As String = "-1", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds_result As DataSet = Nothing
        Dim argList(13) As String
        Dim paramList(13) As String

        ' 0 - GET_LAST_HOURS, GET_DAYS_FROM_START, GET_WEEKS_FROM_START, GET_LAST_DAYS, GET_MINUTES_FROM_START
        ' 1 - GET_WEEKS_FROM_START
        ' 2 - Hours
        argList(0) = "sConnectToken"
        argList(1) = "function_interface"
        argList(2) = "function_interface_val"
        argList(3) = "asset_uuid"
        argList(4) = "segment_uuid"
        argList(5) = "belmemex_mloc_type_id"
        argList(6) = "belmemex_as_sect_id"
        argList(7) = "test_type_id"
        argList(8) = "TIMEZONE_OFFSET_IN_MINUTES"
        argList(9) = "last_gmt_event"
        argList(10) = "interval_type"
        argList(11) = "interval_value"
        argList(12) = "aggregate_function"
        argList(13) = "count_only"

        paramList(0) = _TSDconnectToken.GetSqlAuthenticationConnectionString()
        paramList(1) = "1"
        paramList(2) = weeks
        paramList(3) = asset_uuid
        paramList(4) = segment_uuid
        paramList(5) = belmemex_mloc_type_id
        paramList(6) = belmemex_as_sect_id
        paramList(7) = test_type_id
        paramList(8) = timezone_offset_in_minutes
        paramList(9) = last_gmt_event
        paramList(10) = "week"
        paramList(11) = "1"
        paramList(12) = aggregate_function
        paramList(13) = convertCountOnly(count_only)

        Try
            ds_result = processGetObjectRequest("getTimeSeriesDataBySeries", argList, paramList, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 23155")
        End Try
        Return ds_result
    End Function

#End Region

End Class
End Namespace
