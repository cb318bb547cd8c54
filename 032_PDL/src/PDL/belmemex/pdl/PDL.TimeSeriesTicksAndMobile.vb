' Reads time-series data, fault-zone alert queue rows and mobile push, session, API-key and
' FCM-token records, and writes them back. Every method builds two parallel String arrays,
' parameter names and their values, with the connection string first. It hands them, with a
' request name, to a shared helper: processGetObjectRequest or getList for reads, and
' insertIntoDB, updateDB or removeFromDB for writes. Time-series reads take their connection
' string from _TSDconnectToken and all other methods from _connectToken. Failures are handled per
' method: some return Nothing, some return False, and some rethrow to the caller.
Imports System.Data
Imports System.Math
Imports belmemex.util

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements System.ICloneable

        ''' <summary>
        ''' Requests data for a series over a span of whole weeks. function_interface is "1" and
        ''' function_interface_val carries the week count, so weeks = 4 is sent as "4", with
        ''' interval_type "week" and interval_value "1".
        ''' </summary>
        Public Function getRecentSeriesByWeeks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
           ByVal belmemex_mloc_type_id As String, ByVal weeks As Integer, ByVal aggregate_function As Integer,
           Optional ByVal timezone_offset_in_minutes As String = "-1", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim returnVal As DataSet = Nothing
            ' sNames and sValues are matched by position, so the Nth name labels the Nth value.
            ' Any parameter added or removed must change both arrays at the same index, or every
            ' later value is sent under the wrong name.
            Dim sNames() As String = New String() {"sConnectToken", "function_interface", "function_interface_val", "asset_uuid", "segment_uuid", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "TIMEZONE_OFFSET_IN_MINUTES", "interval_type", "interval_value", "use_last_gmt_event", "aggregate_function", "count_only"}
            ' weeks and aggregate_function are Integers placed in a String array, so they are
            ' converted to their decimal text. This default timezone offset is "-1", while the
            ' tick-based methods below default to "0".
            Dim sValues() As String = New String() {_TSDconnectToken.GetSqlAuthenticationConnectionString(), "1", weeks, asset_uuid, segment_uuid, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, timezone_offset_in_minutes, "week", "1", "0", aggregate_function, convertCountOnly(count_only)}
            '"TIMEZONE_OFFSET_IN_MINUTES" is opposite of SQl server - so use negative of javascript offset 
            Try
                ' If the request throws, the error is logged and returnVal stays Nothing, so
                ' callers must check for Nothing before using the DataSet.
                returnVal = processGetObjectRequest("getTimeSeriesDataBySeries", sNames, sValues, row_count, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23155")
            End Try
            Return returnVal
        End Function

        ''' <summary>
        ''' Tick-based variant of the same request. function_interface is "2" and
        ''' function_interface_val carries the hour count; with no reference event given,
        ''' use_last_gmt_event is "0" and the greater-than condition is "1".
        ''' </summary>
        Public Function getRecentSeriesByTicks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
           ByVal belmemex_mloc_type_id As String, ByVal hours As Integer,
           Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim returnVal As DataSet = Nothing
            Dim sNames() As String = New String() {"sConnectToken", "function_interface", "function_interface_val", "asset_uuid", "segment_uuid", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "TIMEZONE_OFFSET_IN_MINUTES", "use_last_gmt_event", "use_greater_than_gmt_event_condition", "count_only"}
            ' hours is converted to text the same way weeks is above, so hours = 6 is sent as "6".
            ' The order here must match the twelve names in sNames.
            Dim sValues() As String = New String() {_TSDconnectToken.GetSqlAuthenticationConnectionString(), "2", hours, asset_uuid, segment_uuid, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, timezone_offset_in_minutes, "0", "1", convertCountOnly(count_only)}
            '"TIMEZONE_OFFSET_IN_MINUTES" is opposite of SQl server - so use negative of javascript offset 
            Try
                ' The same request name is used by all four series methods; only the flags and the
                ' interval fields in the arrays tell the calls apart.
                returnVal = processGetObjectRequest("getTimeSeriesDataBySeries", sNames, sValues, row_count, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23155")
            End Try
            Return returnVal
        End Function

        ''' <summary>
        ''' Fetches tick-based series data relative to a supplied last_gmt_event. Its condition
        ''' flags are the mirror of getNewerSeriesByTicks: less-than is "1" and greater-than is "0".
        ''' </summary>
        Public Function getPreviousSeriesByTicks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
                ByVal belmemex_mloc_type_id As String, ByVal hours As Integer, ByVal last_gmt_event As String,
                Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim returnVal As DataSet = Nothing
            Dim sNames() As String = New String() {"sConnectToken", "function_interface", "function_interface_val", "asset_uuid", "segment_uuid", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "TIMEZONE_OFFSET_IN_MINUTES", "last_gmt_event", "USE_LESS_THAN_GMT_EVENT_CONDITION", "USE_GREATER_THAN_GMT_EVENT_CONDITION", "count_only"}
            ' last_gmt_event is passed through unchanged as text, so its format must be whatever
            ' the getTimeSeriesDataBySeries request accepts.
            Dim sValues() As String = New String() {_TSDconnectToken.GetSqlAuthenticationConnectionString(), "2", hours, asset_uuid, segment_uuid, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, timezone_offset_in_minutes, last_gmt_event, "1", "0", convertCountOnly(count_only)}
            '"TIMEZONE_OFFSET_IN_MINUTES" is opposite of SQl server - so use negative of javascript offset 
            Try
                returnVal = processGetObjectRequest("getTimeSeriesDataBySeries", sNames, sValues, row_count, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23155")
            End Try
            Return returnVal
        End Function

        ''' <summary>
        ''' Counterpart to getPreviousSeriesByTicks. The caller's first_gmt_event goes out under the
        ''' name start_gmt_event, and the flags are swapped: less-than "0", greater-than "1".
        ''' </summary>
        Public Function getNewerSeriesByTicks(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
                ByVal belmemex_mloc_type_id As String, ByVal hours As Integer, ByVal first_gmt_event As String,
                Optional ByVal timezone_offset_in_minutes As String = "0", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim returnVal As DataSet = Nothing
            ' The name list differs from getPreviousSeriesByTicks only in start_gmt_event
            ' replacing last_gmt_event, so the two arrays must stay the same length and order.
            Dim sNames() As String = New String() {"sConnectToken", "function_interface", "function_interface_val", "asset_uuid", "segment_uuid", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "TIMEZONE_OFFSET_IN_MINUTES", "start_gmt_event", "USE_LESS_THAN_GMT_EVENT_CONDITION", "USE_GREATER_THAN_GMT_EVENT_CONDITION", "count_only"}
            Dim sValues() As String = New String() {_TSDconnectToken.GetSqlAuthenticationConnectionString(), "2", hours, asset_uuid, segment_uuid, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, timezone_offset_in_minutes, first_gmt_event, "0", "1", convertCountOnly(count_only)}
            '"TIMEZONE_OFFSET_IN_MINUTES" is opposite of SQl server - so use negative of javascript offset 
            Try
                returnVal = processGetObjectRequest("getTimeSeriesDataBySeries", sNames, sValues, row_count, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23155")
            End Try
            Return returnVal
        End Function


        ''' <summary>
        ''' Returns a count rather than rows. count_only is always "1" here, and the count comes
        ''' back through the ByRef row-count argument of processGetObjectRequest, not through the
        ''' DataSet.
        ''' </summary>
        Public Function getTimeSeriesTestEventCount(ByVal asset_uuid As String, ByVal segment_uuid As String, ByVal gmt_event As String) As Integer
            Dim returnVal As DataSet = Nothing
            Dim sNames() As String = New String() {"sConnectToken", "asset_uuid", "segment_uuid", "gmt_event", "count_only"}
            Dim sValues() As String = New String() {_TSDconnectToken.GetSqlAuthenticationConnectionString(), asset_uuid, segment_uuid, gmt_event, "1"}
            ' Starts at 0, so 0 is returned if the request throws before a count is written back.
            Dim recordCount As Integer = 0
            Try
                ' recordCount is an Integer handed to the ByRef row-count argument; Visual Basic
                ' converts it on the way in and copies the converted value back after the call
                ' returns normally.
                returnVal = processGetObjectRequest("getTimeSeriesDataTable", sNames, sValues, recordCount, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23452")
            End Try
            Return recordCount
        End Function


        'getTimeSeriesFaultZoneAlertsUploadQueueTemplate
        Public Function getTimeSeriesFaultZoneAlertsUploadQueueTemplate() As DataSet
            ' Local row_count only satisfies getList's argument; its value is discarded.
            Dim row_count As String = ""
            Dim sNames() As String = New String() {"sConnectToken", "structure_only", "count_only"}
            ' The Integers 1 and 0 are converted to "1" and "0", which sends structure_only "1"
            ' and count_only "0" to the upload-queue request.
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), 1, 0}
            Try
                Return getList("getTimeSeriesFaultZoneAlertsUploadQueue", sNames, sValues, row_count)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads upload-queue rows filtered by asset and event time. On any exception it returns
        ''' Nothing without logging, so a failure and a missing result look the same to the caller.
        ''' </summary>
        Public Function getTimeSeriesFaultZoneUploadQueue(ByVal asset_UUID As String, ByVal gmt_event As String,
                                                          Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "asset_UUID", "gmt_event", "count_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID, gmt_event, convertCountOnly(count_only)}
            Try
                Return getList("getTimeSeriesFaultZoneAlertsUploadQueue", sNames, sValues, row_count)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Uses the same request as the template and filter methods, but sends get_top_result "1"
        ''' instead of structure_only or filters.
        ''' </summary>
        Public Function getNextTimeSeriesFaultZoneUploadQueue() As DataSet
            Dim row_count As String = ""
            Dim sNames() As String = New String() {"sConnectToken", "get_top_result", "count_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), 1, 0}
            Try
                Return getList("getTimeSeriesFaultZoneAlertsUploadQueue", sNames, sValues, row_count)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The dataset is read through alert_ds, a second reference to the same object, so nothing
        ''' is copied before validation.
        ''' </summary>
        Public Function createTimeSeriesFaultZoneUploadQueue(ByRef incoming_dataset As DataSet) As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = incoming_dataset
            Try
                ' False is returned both when validation rejects the dataset and when the insert
                ' throws. The exception is logged rather than passed to the caller.
                If isValidDatatable(alert_ds, "q_time_series_faultzone_alerts_upload_queue") Then
                    ' Inserts only after isValidDatatable accepts the dataset for the named queue
                    ' table; successful stays False otherwise.
                    successful = insertIntoDB("createTimeSeriesFaultZoneAlertsUploadQueue", alert_ds)
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error createTimeSeriesFaultZoneUploadQueue")

            End Try
            Return successful
        End Function

        ''' <summary>
        ''' Renames the caller's DataSet before removal. The rename stays on the object after the
        ''' call, so a caller reusing the dataset will see the new DataSetName.
        ''' </summary>
        Public Function removeTimeSeriesFaultZoneUploadQueue(ByRef incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_time_series_faultzone_alerts_upload_queue"
                Return removeFromDB("removeTimeSeriesFaultzoneAlertsUploadQueue", incoming_dataset)
            Catch ex As Exception
                ' Unlike the create methods, removal failures are passed on to the caller instead
                ' of becoming a False result.
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Inserts through the createTimeSeriesFaultZoneAlerts request once isValidDatatable
        ''' accepts the dataset. Any exception is swallowed without logging, and the method returns
        ''' False.
        ''' </summary>
        Public Function createTimeSeriesFaultZoneAlerts(ByRef incoming_dataset As DataSet) As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = incoming_dataset
            Try
                If isValidDatatable(alert_ds, "q_time_series_faultzone_alerts_upload_queue") Then
                    successful = insertIntoDB("createTimeSeriesFaultZoneAlerts", alert_ds)
                End If
            Catch ex As Exception

            End Try
            Return successful
        End Function


        'public functions for time series faultzones
        Public Function getTimeSeriesFaultZoneAlert(Optional ByVal asset_uuid As String = "",
                                                    Optional ByVal gmt_event As String = "",
                                                    Optional ByVal segment_uuid As String = "",
                                                          Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            ' All three filters default to empty strings and are always sent, whether or not the
            ' caller supplied them.
            Dim sNames() As String = New String() {"sConnectToken", "asset_uuid", "gmt_event", "segment_uuid", "count_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid, gmt_event, segment_uuid, convertCountOnly(count_only)}
            Try
                Return getList("getTimeSeriesFaultZoneAlert", sNames, sValues, row_count)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' An empty string literal is passed for the row-count argument, so no count is returned to
        ''' the caller. Exceptions are rethrown rather than turned into Nothing.
        ''' </summary>
        Public Function getFaultZoneReportTemplate(ByVal belmemex_as_type_id As String) As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "belmemex_as_type_id"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_as_type_id}
            Try
                Return getList("getFaultZoneReportTemplate", sNames, sValues, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function getMissingTestEventAgents() As DataSet
            ' This starts as an empty DataSet, so a failed request returns an empty DataSet rather
            ' than Nothing. The exception is logged and not rethrown.
            Dim returnVal As DataSet = New DataSet
            Dim sNames() As String = New String() {"sConnectToken"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString}
            Dim row_count As String = ""
            Try
                returnVal = processGetObjectRequest("getMissingTestEventAgents", sNames, sValues, row_count, Nothing)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error getMissingTestEventAgents")

            End Try
            Return returnVal
        End Function


        ''' <summary>
        ''' Sends the asset under the name "asset_UUID" and include_test_list as given. The result
        ''' is Nothing if getList throws, after the error is logged.
        ''' </summary>
        Public Function getTestByEventList(ByVal asset_uuid As String, ByVal include_test_list As String,
                Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "asset_UUID", "include_test_list", "count_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid, include_test_list, convertCountOnly(count_only)}
            Dim returnVal As DataSet = Nothing
            Try
                returnVal = getList("getTestByEventList", sNames, sValues, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 23637")
            End Try
            Return returnVal
        End Function

        'Mobile push information for the agents app
        Public Function getMobilePushInfoList(Optional ByVal agent_uuid As String = "", Optional ByVal firebase_token As String = "",
                                                    Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            ' Only agent_uuid and firebase_token are placed in the arrays, so these are the only
            ' filters this request receives.
            Dim sNames() As String = New String() {"sConnectToken", "agent_uuid", "firebase_token"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), agent_uuid, firebase_token}

            Try
                ' The new DataSet is replaced by getList's result at once, so the returned object
                ' is whatever getList returns.
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobilePushInfoList", sNames, sValues, row_count)
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Reuses the getMobilePushInfoList request with structure_only "1", so the same request
        ''' serves both row queries and this template.
        ''' </summary>
        Public Function getMobilePushInfoTemplate() As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "structure_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobilePushInfoList", sNames, sValues, "")
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' return_dataset and site_code are accepted but not read in this method; the result
        ''' depends only on validation and insertIntoDB.
        ''' </summary>
        Public Function createMobilePushInfo(ByRef asset_message_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = asset_message_dataset

            Try
                ' Validates against q_belmemex_mobile_push_info before inserting. A rejected
                ' dataset and a thrown exception both return False.
                If isValidDatatable(alert_ds, "q_belmemex_mobile_push_info") Then
                    successful = insertIntoDB("createMobilePushInfo", alert_ds)
                End If

            Catch ex As Exception

            End Try

            Return successful
        End Function

        Public Function editMobilePushInfo(ByRef mobile_push_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' Success here means only that updateDB returned without throwing.
                updateDB("editMobilePushInfo", mobile_push_dataset)
                successful = True
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

        Public Function removeMobilePushInfo(ByRef mobile_push_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' Returns removeFromDB's own result; an exception becomes False instead of
                ' reaching the caller.
                successful = removeFromDB("removeMobilePushInfo", mobile_push_dataset)
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

        Public Function getMobileSessionTokens(Optional ByVal id As String = "", Optional ByVal user_name As String = "", Optional ByVal agent_uuid As String = "",
                                            Optional ByVal token As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            ' Sends four optional filters, each defaulting to an empty string, after the
            ' connection string.
            Dim sNames() As String = New String() {"sConnectToken", "id", "user_name", "agent_uuid", "token"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), id, user_name, agent_uuid, token}

            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileSessionTokens", sNames, sValues, row_count)
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Same request as getMobileSessionTokens, but with structure_only "1" in place of the
        ''' filters.
        ''' </summary>
        Public Function getMobileSessionTokensTemplate() As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "structure_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileSessionTokens", sNames, sValues, "")
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function createMobileSessionTokens(ByRef mobile_session_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = mobile_session_dataset

            Try
                ' Inserts only when isValidDatatable accepts q_belmemex_mobile_session_tokens;
                ' otherwise, or on an exception, False is returned.
                If isValidDatatable(alert_ds, "q_belmemex_mobile_session_tokens") Then
                    successful = insertIntoDB("createMobileSessionTokens", alert_ds)
                End If

            Catch ex As Exception

            End Try

            Return successful
        End Function

        Public Function editMobileSessionTokens(ByRef mobile_session_token_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' As with editMobilePushInfo, True means updateDB completed without throwing.
                updateDB("editMobileSessionTokens", mobile_session_token_dataset)
                successful = True
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

        Public Function removeMobileSessionTokens(ByRef mobile_session_token_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' Exceptions from removeFromDB become False, so callers cannot tell a thrown error
                ' from a remove that reported failure.
                successful = removeFromDB("removeMobileSessionTokens", mobile_session_token_dataset)
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

        Public Function getMobileAPIKeys(Optional ByVal api_key As String = "", Optional ByVal user_name As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            ' The request parameter names are "apikey" and "username", not the method's argument
            ' names; the names in the array are the ones that reach getList.
            Dim sNames() As String = New String() {"sConnectToken", "apikey", "username"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), api_key, user_name}

            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileAPIKeys", sNames, sValues, row_count)
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Template form of getMobileAPIKeys: the same request with structure_only "1" and an empty
        ''' literal for the row count.
        ''' </summary>
        Public Function getMobileAPIKeysTemplate() As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "structure_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileAPIKeys", sNames, sValues, "")
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function creategetMobileAPIKeys(ByRef mobile_api_keys_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = mobile_api_keys_dataset

            Try
                ' Validates against q_belmemex_mobile_api_keys, then inserts through the
                ' "createMobileAPIKeys" request, whose name differs from this method's name.
                If isValidDatatable(alert_ds, "q_belmemex_mobile_api_keys") Then
                    successful = insertIntoDB("createMobileAPIKeys", alert_ds)
                End If

            Catch ex As Exception

            End Try

            Return successful
        End Function

        Public Function removeMobileAPIKeys(ByRef mobile_api_keys_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' Returns removeFromDB's result, or False if it throws.
                successful = removeFromDB("removeMobileAPIKeys", mobile_api_keys_dataset)
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

        Public Function getMobileFCMTokens(Optional ByVal firebase_device_token As String = "", Optional ByVal user_name As String = "", Optional ByVal last_notification As String = "",
                                            Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            ' These request names are in mixed case ("FirebaseDeviceToken", "UserName",
            ' "lastNotification"), and each must stay at the same index as its value in sValues.
            Dim sNames() As String = New String() {"sConnectToken", "FirebaseDeviceToken", "UserName", "lastNotification"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), firebase_device_token, user_name, last_notification}

            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileFCMTokens", sNames, sValues, row_count)
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Template form of getMobileFCMTokens, using structure_only "1".
        ''' </summary>
        Public Function getMobileFCMTokensTemplate() As DataSet
            Dim sNames() As String = New String() {"sConnectToken", "structure_only"}
            Dim sValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Try
                Dim return_dataset As New DataSet
                return_dataset = getList("getMobileFCMTokens", sNames, sValues, "")
                Return return_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function createMobileFCMTokens(ByRef mobile_fcm_token_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
            Dim successful As Boolean = False
            Dim alert_ds As DataSet = mobile_fcm_token_dataset

            Try
                ' Inserts only when isValidDatatable accepts q_belmemex_mobile_fcm_tokens; any
                ' exception is swallowed and False is returned.
                If isValidDatatable(alert_ds, "q_belmemex_mobile_fcm_tokens") Then
                    successful = insertIntoDB("createMobileFCMTokens", alert_ds)
                End If

            Catch ex As Exception

            End Try

            Return successful
        End Function

        Public Function editMobileFCMTokens(ByRef mobile_fcm_token_dataset As DataSet) As Boolean
            Dim successful As Boolean = False

            Try
                ' True is reported whenever updateDB returns normally; any exception yields False.
                updateDB("editMobileFCMTokens", mobile_fcm_token_dataset)
                successful = True
            Catch ex As Exception
                successful = False
            End Try

            Return successful
        End Function

    End Class

End Namespace
