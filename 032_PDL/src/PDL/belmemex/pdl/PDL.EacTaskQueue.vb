' Wraps named server-side list requests for the EAC task queue and BelmeMex test tables, each
' returned as a DataSet. Every method builds two parallel arrays: tag names, and string values
' paired with them by position. The SQL authentication connection string from _connectToken is
' always first in both. The arrays go with a request name to getList or processGetObjectRequest.
' Several getList-based methods then decode the data_value column in place through
' unicodeDecodeDataColumn, while the NoDataValue and TaskList variants skip that step. Most
' methods show errors through Debug.DisplayError instead of throwing, two let exceptions reach the
' caller, and getBelmeMexTestEventChannelTestSetupDataValue parses the decoded data_value from
' getBelmeMexTestEventChannelTestSetup as XML.
Imports System.Xml.XPath
Imports System.IO
Imports belmemex.util

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable

#Region "BELMEMEX_TEST_CONTROLLER queries"

        ''' <summary>
        ''' Fixes three filters to constants: completed_only and get_first_result are "1" and
        ''' eam_action_type is "8". Callers therefore choose only the EAM and the last-request flag.
        ''' The get_last_request flag goes out under the tag get_last_completed_time, not
        ''' get_last_request.
        ''' </summary>
        Public Function getEAMUploadedTestInEACTaskQueue(Optional ByVal eam_UUID As String = "", Optional ByVal get_last_request As Boolean = True,
                                            Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            ' sTags and sValues must keep the same length and order, because the tag at each index
            ' is paired with the value at that index; a new filter has to be inserted into both
            ' arrays at the same position.
            Dim sTags() As String = {"sConnectToken", "eam_UUID", "get_last_completed_time", "completed_only", "eam_action_type", "get_first_result", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_UUID, convertCountOnly(get_last_request), "1", "8", "1", convertCountOnly(count_only)}
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                ' Errors are shown, not thrown. dsReturn is Nothing if getList itself threw, but
                ' if only the decode threw, the dataset already returned by getList is still
                ' handed back with no guarantee that data_value was decoded.
                Debug.DisplayError(ex, "Error pdo 18714")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' The broadest task-queue query: every filter is sent, including a single task_UUID, with
        ''' empty strings for unset ones. The four Boolean flags are turned into strings by
        ''' convertCountOnly.
        ''' </summary>
        Public Function getEACTaskQueue(Optional ByVal task_UUID As String = "",
                                        Optional ByVal eac_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal test_type_id As String = "",
                                        Optional ByVal completed_value As String = "",
                                        Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal include_task_uuid_list As String = "",
                                        Optional ByVal exclude_task_uuid_list As String = "",
                                        Optional ByVal request_date_greater_than As String = "",
                                        Optional ByVal get_first_result As Boolean = False,
                                        Optional ByVal get_last_request As Boolean = False,
                                        Optional ByVal eam_action_type As String = "",
                                        Optional ByVal eac_serial_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "task_UUID", "eac_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "include_task_uuid_list", "exclude_task_uuid_list", "request_greater_than_date", "get_first_result", "get_last_request", "eam_action_type", "eac_serial_id", "count_only"}
            ' completed_value is a string sent as given under the tag completed, unlike the
            ' Boolean flags, so the caller must supply the exact text the request expects.
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), task_UUID, eac_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), include_task_uuid_list, exclude_task_uuid_list, request_date_greater_than, convertCountOnly(get_first_result), convertCountOnly(get_last_request), eam_action_type, eac_serial_id, convertCountOnly(count_only)}
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18735")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Uses the same request as getEACTaskQueue, but top_results_to_return replaces
        ''' get_first_result and is sent as a raw string under get_top_result. There is no task_UUID
        ''' parameter, so a particular task can only be targeted through include_task_uuid_list. The
        ''' parameter order also differs from getEACTaskQueue, which matters for positional callers.
        ''' </summary>
        Public Function getTopEACTaskQueue(Optional ByVal top_results_to_return As String = "",
                                        Optional ByVal include_task_uuid_list As String = "",
                                        Optional ByVal eac_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal test_type_id As String = "",
                                        Optional ByVal completed_value As String = "",
                                        Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal exclude_task_uuid_list As String = "",
                                        Optional ByVal request_date_greater_than As String = "",
                                        Optional ByVal get_last_request As Boolean = False,
                                        Optional ByVal eam_action_type As String = "",
                                        Optional ByVal eac_serial_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "include_task_uuid_list", "exclude_task_uuid_list", "request_greater_than_date", "get_top_result", "get_last_request", "eam_action_type", "eac_serial_id", "count_only"}
            ' Example: top_results_to_return "5" and eac_UUID "X" put "5" at index 9 beside the
            ' tag get_top_result and "X" at index 1 beside eac_UUID; every other unset filter is
            ' sent as an empty string.
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), include_task_uuid_list, exclude_task_uuid_list, request_date_greater_than, top_results_to_return, convertCountOnly(get_last_request), eam_action_type, eac_serial_id, convertCountOnly(count_only)}
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18735")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Runs the separate getEACTaskQueueWithNoDataValue request through processGetObjectRequest
        ''' instead of getList, and never calls unicodeDecodeDataColumn, so the rows come back
        ''' exactly as the request returns them.
        ''' </summary>
        Public Function getEACTaskQueueWithNoDataValue(Optional ByVal include_task_uuid_list As String = "",
                                        Optional ByVal eac_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal test_type_id As String = "",
                                        Optional ByVal completed_value As String = "",
                                        Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal exclude_task_uuid_list As String = "",
                                        Optional ByVal request_date_greater_than As String = "",
                                        Optional ByVal get_first_result As Boolean = False,
                                        Optional ByVal get_last_request As Boolean = False,
                                        Optional ByVal eam_action_type As String = "",
                                        Optional ByVal eac_serial_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "include_task_uuid_list", "exclude_task_uuid_list", "request_greater_than_date", "get_first_result", "get_last_request", "eam_action_type", "eac_serial_id", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), include_task_uuid_list, exclude_task_uuid_list, request_date_greater_than, convertCountOnly(get_first_result), convertCountOnly(get_last_request), eam_action_type, eac_serial_id, convertCountOnly(count_only)}
            Try
                dsReturn = processGetObjectRequest("getEACTaskQueueWithNoDataValue", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18735")
            End Try
            Return dsReturn
        End Function
        ''' <summary>
        ''' Shares the getEACTaskQueueWithNoDataValue request with the method above, but sends
        ''' get_top_result second and leaves get_first_result and get_last_request out entirely
        ''' rather than sending them as false.
        ''' </summary>
        Public Function getEACTaskQueueTopEntriesWithNoDataValue(Optional ByVal top_results_to_return As String = "",
                                        Optional ByVal include_task_uuid_list As String = "",
                                        Optional ByVal eac_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal test_type_id As String = "",
                                        Optional ByVal completed_value As String = "",
                                        Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal exclude_task_uuid_list As String = "",
                                        Optional ByVal request_date_greater_than As String = "",
                                        Optional ByVal eam_action_type As String = "",
                                        Optional ByVal eac_serial_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "get_top_result", "eac_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "include_task_uuid_list", "exclude_task_uuid_list", "request_greater_than_date", "eam_action_type", "eac_serial_id", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), top_results_to_return, eac_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), include_task_uuid_list, exclude_task_uuid_list, request_date_greater_than, eam_action_type, eac_serial_id, convertCountOnly(count_only)}
            Try
                dsReturn = processGetObjectRequest("getEACTaskQueueWithNoDataValue", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18735")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Same tags and order as getEACTaskQueueWithNoDataValue, aimed at the
        ''' getEACTaskQueueTaskListWithMinimumFields request; nothing is decoded afterwards.
        ''' </summary>
        Public Function getEACTaskQueueTaskList(Optional ByVal include_task_uuid_list As String = "",
                                        Optional ByVal eac_UUID As String = "",
                                        Optional ByVal eam_UUID As String = "",
                                        Optional ByVal test_type_id As String = "",
                                        Optional ByVal completed_value As String = "",
                                        Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal exclude_task_uuid_list As String = "",
                                        Optional ByVal request_date_greater_than As String = "",
                                        Optional ByVal get_first_result As Boolean = False,
                                        Optional ByVal get_last_request As Boolean = False,
                                        Optional ByVal eam_action_type As String = "",
                                        Optional ByVal eac_serial_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "include_task_uuid_list", "exclude_task_uuid_list", "request_greater_than_date", "get_first_result", "get_last_request", "eam_action_type", "eac_serial_id", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), include_task_uuid_list, exclude_task_uuid_list, request_date_greater_than, convertCountOnly(get_first_result), convertCountOnly(get_last_request), eam_action_type, eac_serial_id, convertCountOnly(count_only)}
            Try
                dsReturn = processGetObjectRequest("getEACTaskQueueTaskListWithMinimumFields", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18735")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Sends the date under request_minimum_date, which is a different tag from the
        ''' request_greater_than_date used by the filter-rich methods above, together with only the
        ''' EAC and the count flag.
        ''' </summary>
        Public Function getEACTaskQueueByMinimumDate(Optional ByVal eac_UUID As String = "", Optional ByVal request_minimum_date As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "request_minimum_date", "count_only"}
            ' Example: eac_UUID "E1" and request_minimum_date "D" produce four pairs: the
            ' connection string, eac_UUID E1, request_minimum_date D, and count_only converted
            ' from False.
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, request_minimum_date, convertCountOnly(count_only)}
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18761")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Sends the getEACTaskQueueByMinimumDate filters to the no-data-value request, with no
        ''' decode afterwards.
        ''' </summary>
        Public Function getEACTaskQueueByMinimumDateWithNoDataValue(Optional ByVal eac_UUID As String = "", Optional ByVal request_minimum_date As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "request_minimum_date", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, request_minimum_date, convertCountOnly(count_only)}
            Try
                dsReturn = processGetObjectRequest("getEACTaskQueueWithNoDataValue", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18761")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Adds a status tag to the minimum-date filters; status_filter is passed as given, and an
        ''' empty value is still sent.
        ''' </summary>
        Public Function getEACTaskQueueTaskListByMinimumDate(Optional ByVal eac_UUID As String = "", Optional ByVal request_minimum_date As String = "", Optional ByVal status_filter As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "eac_UUID", "request_minimum_date", "status", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_UUID, request_minimum_date, status_filter, convertCountOnly(count_only)}
            Try
                dsReturn = processGetObjectRequest("getEACTaskQueueTaskListWithMinimumFields", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 19142")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' eam_UUID is the one required argument here. The other filters mirror getEACTaskQueue,
        ''' but the date goes under request_minimum_date, and eac_UUID, eac_serial_id and both task
        ''' UUID lists are never sent.
        ''' </summary>
        Public Function getEAMEACTaskQueue(ByVal eam_UUID As String, Optional ByVal task_UUID As String = "",
                                        Optional ByVal test_type_id As String = "", Optional ByVal completed_value As String = "", Optional ByVal pending_only As Boolean = False,
                                        Optional ByVal request_minimum_date As String = "", Optional ByVal get_first_result As Boolean = False,
                                        Optional ByVal get_last_request As Boolean = False, Optional eam_action_type As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "task_UUID", "eam_UUID", "test_type_id", "completed", "pending_only", "request_minimum_date", "get_first_result", "get_last_request", "eam_action_type", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), task_UUID, eam_UUID, test_type_id, completed_value, convertCountOnly(pending_only), request_minimum_date, convertCountOnly(get_first_result), convertCountOnly(get_last_request), eam_action_type, convertCountOnly(count_only)}
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18782")
            End Try
            Return dsReturn
        End Function
        ''' <summary>
        ''' Sends only structure_only "1" and no filters to getEACTaskQueue. The row count lands in
        ''' the local sRowCount and is dropped, so callers receive only the DataSet.
        ''' </summary>
        Public Function getEACTaskQueueTemplate() As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "structure_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Dim sRowCount As String = ""
            Try
                dsReturn = getList("getEACTaskQueue", sTags, sValues, sRowCount, Nothing, "")
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18807")
            End Try
            Return dsReturn
        End Function


#End Region

#Region "BELMEMEX Test Tables"

        ''' <summary>
        ''' Unlike most methods here, nothing is shown and swallowed: any exception from building
        ''' the arrays or from processGetObjectRequest reaches the caller. min_gmt_event and
        ''' max_gmt_event travel under the tags min_gmt_alarm and max_gmt_alarm. With defaults,
        ''' source_filter is "0" and lc_test_status 1 becomes "1" through CStr.
        ''' </summary>
        Public Function getBelmeMexTestEventDateList(ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
           Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "",
               Optional ByVal source_filter As String = "0", Optional ByVal lc_test_status As Integer = 1, Optional ByVal count_only As Boolean = False,
               Optional ByRef row_count As String = "") As DataSet
            Try
                Dim sTags As String() = {"sConnectToken", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_alarm", "max_gmt_alarm", "source_filter", "lc_test_status", "count_only"}
                Dim sValues As String() = {_connectToken.GetSqlAuthenticationConnectionString, asset_UUID, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, source_filter, CStr(lc_test_status), convertCountOnly(count_only)}
                Return processGetObjectRequest("getBelmeMexTestEventDateList", sTags, sValues, row_count, Nothing, "")
            Catch e As Exception
                Throw e
            End Try
        End Function

        ''' <summary>
        ''' This runs the same named request as getBelmeMexTestEventChannelTestSetup but sends only
        ''' structure_only. It does not decode data_value.
        ''' </summary>
        Public Function getBelmeMexTestEventChannelTestSetupTemplate() As DataSet
            ' Sends the same structure_only "1" pair as getEACTaskQueueTemplate. The row count
            ' goes to a local and is dropped.
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "structure_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Dim sRowCount As String = ""
            Try
                dsReturn = getList("getBelmeMexTestEventChannelTestSetup", sTags, sValues, sRowCount, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18244")
            End Try
            Return dsReturn
        End Function
        ''' <summary>
        ''' enabled_only goes through convertCountOnly just like count_only, while drive_status is
        ''' sent as given. Exceptions reach the caller, and no column is decoded.
        ''' </summary>
        Public Function getAvailableChannelConfigAssetTypes(Optional ByVal enabled_only As Boolean = False, Optional ByVal drive_status As String = "", Optional ByVal count_only As Boolean = False,
                                                          Optional ByRef row_count As String = "") As DataSet

            Try
                Dim sTags As String() = {"sConnectToken", "enabled_only", "drive_status", "count_only"}
                Dim sValues As String() = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(enabled_only), drive_status, convertCountOnly(count_only)}
                Return getList("getAvailableChannelConfigAssetTypes", sTags, sValues, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Any filter left as an empty string is still sent. data_value is decoded before the
        ''' dataset is returned, which getBelmeMexTestEventChannelTestSetupDataValue relies on when
        ''' it parses that column as XML.
        ''' </summary>
        Public Function getBelmeMexTestEventChannelTestSetup(Optional ByVal asset_UUID As String = "", Optional ByVal test_event_UUID As String = "", Optional ByVal gmt_event As String = "",
            Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal count_only As Boolean = False,
            Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As DataSet = Nothing
            Dim sTags() As String = {"sConnectToken", "asset_UUID", "test_event_UUID", "gmt_event", "belmemex_as_sect_id", "test_type_id", "count_only"}
            Dim sValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID, test_event_UUID, gmt_event, belmemex_as_sect_id, test_type_id, convertCountOnly(count_only)}
            Try
                dsReturn = getList("getBelmeMexTestEventChannelTestSetup", sTags, sValues, row_count, Nothing, "")
                ' If getList throws, Nothing is returned; if only this decode throws, the dataset
                ' from getList is returned anyway, which the XML parsing in the next method then
                ' works from.
                unicodeDecodeDataColumn(dsReturn, "data_value", "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 18241")
            End Try
            Return dsReturn
        End Function

        ''' <summary>
        ''' Returns the XML stored in data_value of the first matching row as a DataSet of its own,
        ''' instead of the query result itself; all filters pass straight through to
        ''' getBelmeMexTestEventChannelTestSetup.
        ''' </summary>
        Public Function getBelmeMexTestEventChannelTestSetupDataValue(Optional ByVal asset_UUID As String = "", Optional ByVal test_event_UUID As String = "", Optional ByVal gmt_event As String = "",
            Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal count_only As Boolean = False,
            Optional ByRef row_count As String = "") As DataSet

            Dim dsReturn As DataSet = Nothing
            Try
                dsReturn = getBelmeMexTestEventChannelTestSetup(asset_UUID, test_event_UUID, gmt_event, belmemex_as_sect_id, test_type_id, count_only, row_count)
                ' Only the first row is used, and no rows gives Nothing. If the inner call
                ' returned Nothing or a dataset without tables, the exception this raises is
                ' caught below and also yields Nothing.
                If dsReturn.Tables(0).Rows.Count > 0 Then
                    ' A DBNull data_value becomes an empty string through ToString, which sends it
                    ' down the branch that keeps the original dataset.
                    Dim strDSXMLString As String = dsReturn.Tables(0).Rows(0)("data_value").ToString
                    ' When data_value is empty, the original query DataSet is returned unchanged,
                    ' so callers cannot assume the result holds tables parsed from XML.
                    If Not String.IsNullOrEmpty(strDSXMLString) Then
                        ' A fresh DataSet is used so that ReadXml infers its tables from the XML
                        ' alone instead of merging them into the query result's tables.
                        dsReturn = New DataSet
                        dsReturn.ReadXml(New StringReader(strDSXMLString))
                    End If
                Else
                    dsReturn = Nothing
                End If
            Catch ex As Exception
                ' Any failure, including malformed XML rejected by ReadXml, returns Nothing after
                ' the error is shown.
                dsReturn = Nothing
                Debug.DisplayError(ex, "Error pdo 19499")
            End Try

            Return dsReturn
        End Function

#End Region


    End Class

End Namespace
