' Wraps named database procedures for segment connection info, asset and site events, event types,
' event messages, segment measurement locations and time-series prior severity ranks. Each read
' builds two parallel arrays, parameter names and string values, with the authentication
' connection string from _connectToken always first. It hands them with a procedure name to
' getList or processGetObjectRequest, which can report a row count back through a ByRef row_count
' argument. Each write stamps the DataSet's DataSetName with an action label and passes it, with a
' procedure name, to insertIntoDB, removeFromDB or updateDB. createEventMsg, transferEventMsg and
' editEventMsg encode the data_value column before writing, and getEventMsg decodes it after
' reading. On failure some methods return Nothing or False and others rethrow.
Imports System.Data.OleDb
Imports belmemex.util

Namespace PDL.belmemex.pdl

    Partial Public Class PDL
        Implements ICloneable

#Region "AUTHENTICATION TOKEN"
#End Region

#Region "   SEGMENT CONNECTION INFO"

        ''' <summary>
        ''' Reads segment connection rows through the getSegmentConnectionInfo procedure. Filters
        ''' the caller omits are still handed to getList, as empty strings, so all six parameters
        ''' are built on every call. Both Boolean flags go through convertCountOnly, so
        ''' show_eam_linked_only is converted the same way as count_only. Failures are rethrown to
        ''' the caller rather than turned into Nothing.
        ''' </summary>
        Public Function getSegmentConnectionInfo(Optional ByVal segment_uuid As String = "",
                                                  Optional ByVal eam_UUID As String = "",
                                                  Optional ByVal asset_UUID As String = "",
                                                  Optional ByVal show_eam_linked_only As Boolean = True,
                                                  Optional ByVal count_only As Boolean = False,
                                                  Optional ByRef row_count As String = "") As DataSet

            Try

                ' Names and values are matched by position: entry i of fieldNames labels entry i
                ' of fieldValues, so adding a parameter means inserting it at the same index in
                ' both arrays.
                Dim fieldNames() As String = {
                "sConnectToken",
                "segment_uuid",
                "eam_UUID",
                "asset_UUID",
                "eam_linked_only",
                "count_only"}

                ' GetSqlAuthenticationConnectionString is called on every request, and its result
                ' always takes index 0 to pair with sConnectToken.
                Dim fieldValues() As String = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                segment_uuid,
                eam_UUID,
                asset_UUID,
                convertCountOnly(show_eam_linked_only),
                convertCountOnly(count_only)}

                ' row_count is passed on ByRef, so whatever getList writes to it reaches this
                ' method's caller.
                Return getList("getSegmentConnectionInfo", fieldNames, fieldValues, row_count)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Calls the same getSegmentConnectionInfo procedure as the method above but filters by
        ''' schedule configuration instead of segment, EAM or asset. Those three names are replaced
        ''' by sched_config_uuid, giving four parameters instead of six.
        ''' </summary>
        Public Function getSegmentConnectionInfoByScheduleUUID(ByVal sched_config_uuid As String,
                                                  Optional ByVal show_eam_linked_only As Boolean = True,
                                                  Optional ByVal count_only As Boolean = False,
                                                  Optional ByRef row_count As String = "") As DataSet

            Try

                Dim fieldNames() As String = {
                "sConnectToken",
                "sched_config_uuid",
                "eam_linked_only",
                "count_only"}

                Dim fieldValues() As String = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                sched_config_uuid,
                convertCountOnly(show_eam_linked_only),
                convertCountOnly(count_only)}
                ' The procedure name matches the overload above, so the procedure receives a
                ' different parameter set depending on which method the caller used.
                Return getList("getSegmentConnectionInfo", fieldNames, fieldValues, row_count)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "       ASSET EVENT LIST"
        ''' <summary>
        ''' Reads asset events, sending the event's own identifier under the parameter name uuid.
        ''' get_last_event is converted with convertCountOnly like the count flag. Any exception,
        ''' including one from building the connection string, yields Nothing instead of being
        ''' rethrown, so callers must test the result before touching its tables.
        ''' </summary>
        Public Function getAssetEventList(Optional ByVal asset_event_uuid As String = "",
                                           Optional ByVal asset_uuid As String = "",
                                           Optional ByVal event_type_uuid As String = "",
                                           Optional ByVal get_last_event As Boolean = False,
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet
            Try

                Dim fieldNames() As String = {
                "sConnectToken",
                "uuid",
                "asset_uuid",
                "event_type_uuid",
                "get_last_event",
                "count_only"}

                Dim fieldValues() As String = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                asset_event_uuid,
                asset_uuid,
                event_type_uuid,
                convertCountOnly(get_last_event),
                convertCountOnly(count_only)}

                Return getList("getAssetEventList", fieldNames, fieldValues, row_count)
            Catch ex As Exception
                ' Returning Nothing here differs from the segment connection readers above, which
                ' rethrow.
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Sends the asset event procedure only structure_only and count_only, with no filter
        ''' parameters, and discards the row count in a local.
        ''' </summary>
        Public Function getAssetEventTemplate() As DataSet
            Dim rowCount As String = ""
            Dim fieldNames() As String = {"sConnectToken", "structure_only", "count_only"}
            ' The integers 1 and 0 are stored in a String array and become "1" and "0" by implicit
            ' conversion. This line runs before the Try, so a failure here propagates instead of
            ' returning Nothing.
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), 1, 0}
            Try
                Return getList("getAssetEventList", fieldNames, fieldValues, rowCount)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Inserts asset event rows through the createAssetEvent procedure. return_dataset is
        ''' passed ByRef, so anything insertIntoDB places in it reaches the caller, and site_code is
        ''' forwarded as the last argument. The fourth and fifth arguments are skipped and the sixth
        ''' is True.
        ''' </summary>
        Public Function createAssetEvent(ByRef incoming_dataset As DataSet,
                                          Optional ByRef return_dataset As DataSet = Nothing,
                                          Optional ByVal site_code As String = "") As Boolean
            Dim status As Boolean = False

            Try
                ' DataSetName is set on the caller's own DataSet, so the caller sees the new name
                ' after the call. If incoming_dataset is Nothing this throws and the method
                ' returns False.
                incoming_dataset.DataSetName = "insert_asset_event"
                status = insertIntoDB("createAssetEvent", incoming_dataset, return_dataset, , , True, , site_code)

            Catch ex As Exception
                ' Most create methods turn any exception into False, while the matching remove
                ' methods rethrow. Callers need to handle both styles.
                status = False
            End Try

            Return status
        End Function

        ''' <summary>
        ''' Deletes asset event rows via the removeAssetEvent procedure. A Nothing argument or any
        ''' failure in removeFromDB is rethrown rather than reported as False.
        ''' </summary>
        Public Function removeAssetEvent(ByRef incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_asset_event"
                Return removeFromDB("removeAssetEvent", incoming_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "   SITE EVENT LIST"
        ''' <summary>
        ''' Mirrors getAssetEventList for sites, with site_uuid in place of asset_uuid and the same
        ''' positional layout; any failure inside the Try returns Nothing.
        ''' </summary>
        Public Function getSiteEventList(Optional ByVal site_event_uuid As String = "",
                                          Optional ByVal site_uuid As String = "",
                                          Optional ByVal event_type_uuid As String = "",
                                          Optional ByVal get_last_event As Boolean = False,
                                          Optional ByVal count_only As Boolean = False,
                                          Optional ByRef row_count As String = "") As DataSet
            Try

                Dim fieldNames() As String = {
                "sConnectToken",
                "uuid",
                "site_uuid",
                "event_type_uuid",
                "get_last_event",
                "count_only"}

                Dim fieldValues() As String = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                site_event_uuid,
                site_uuid,
                event_type_uuid,
                convertCountOnly(get_last_event),
                convertCountOnly(count_only)}

                Return getList("getSiteEventList", fieldNames, fieldValues, row_count)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Same structure-only request as getAssetEventTemplate, sent to the site event procedure.
        ''' The values line sits outside the Try, so a failure there propagates.
        ''' </summary>
        Public Function getSiteEventTemplate() As DataSet
            Dim rowCount As String = ""
            Dim fieldNames() As String = {"sConnectToken", "structure_only", "count_only"}
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), 1, 0}
            Try
                Return getList("getSiteEventList", fieldNames, fieldValues, rowCount)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Same insert sequence as createAssetEvent with the insert_site_event label and
        ''' createSiteEvent procedure; any exception, including a Nothing dataset, gives False.
        ''' </summary>
        Public Function createSiteEvent(ByRef incoming_dataset As DataSet,
                                          Optional ByRef return_dataset As DataSet = Nothing,
                                          Optional ByVal site_code As String = "") As Boolean
            Dim status As Boolean = False

            Try
                incoming_dataset.DataSetName = "insert_site_event"
                status = insertIntoDB("createSiteEvent", incoming_dataset, return_dataset, , , True, , site_code)

            Catch ex As Exception
                status = False
            End Try

            Return status
        End Function

        ''' <summary>
        ''' Counterpart of removeAssetEvent for site events; failures are rethrown.
        ''' </summary>
        Public Function removeSiteEvent(ByRef incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_site_event"
                Return removeFromDB("removeSiteEvent", incoming_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
        '============================EVENT TYPE============================================================================
#Region " REF BELMEMEX EVENT TYPE"
        ''' <summary>
        ''' Looks up event type reference rows by any mix of UUID, info source and event type id.
        ''' count_only is always sent as 0 and the row count stays in a local, so callers cannot
        ''' request counts here.
        ''' </summary>
        Public Function getRefBelmeMexEventType(Optional ByVal event_type_uuid As String = "",
                                            Optional ByVal info_source_uuid As String = "",
                                            Optional ByVal belmemex_event_type_id As String = "") As DataSet
            Dim rowCount As String = ""
            Dim fieldNames() As String = {"sConnectToken", "UUID", "info_source", "belmemex_event_type_id", "count_only"}
            ' The argument info_source_uuid is sent under the parameter name info_source. The
            ' names array, not the argument name, decides what the procedure receives.
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), event_type_uuid,
                                           info_source_uuid, belmemex_event_type_id, 0}
            Try
                Return getList("getRefBelmeMexEventType", fieldNames, fieldValues, rowCount)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

        '============================EVENT MESSAGES========================================================================

        Public Function getEventMsgListWithNoData(Optional ByVal event_message_UUID As String = "",
                                                   Optional ByVal eac_UUID As String = "",
                                                   Optional ByVal site_UUID As String = "",
                                                   Optional ByVal asset_UUID As String = "",
                                                   Optional ByVal segment_UUID As String = "",
                                                   Optional ByVal eam_UUID As String = "",
                                                   Optional ByVal event_type_UUID As String = "",
                                                   Optional ByVal event_object_id As String = "",
                                                   Optional ByVal event_message_type_id As String = "",
                                                   Optional ByVal min_gmt_created As String = "",
                                                   Optional ByVal max_gmt_created As String = "",
                                                   Optional ByVal max_return_results As String = "",
                                                   Optional ByVal starting_row_index As String = "",
                                                   Optional ByVal ending_row_index As String = "",
                                                   Optional ByVal structure_only As Boolean = False,
                                                   Optional ByVal count_only As Boolean = False,
                                                   Optional ByRef row_count As String = "") As DataSet
            ' Reads event messages with include_data fixed at 0, so unlike getEventMsgUUIDList the
            ' caller cannot ask for full data_value contents, and no decoding is applied. Paging
            ' values max_return_results and the starting and ending row index pass through
            ' unchanged as strings. The arrays are built before the Try, so a connection string
            ' failure propagates while a failed request returns Nothing.
            Dim dsReturn As New DataSet
            ' Here eam_UUID comes before segment_UUID, while getEventMsgUUIDList and getEventMsg
            ' place segment first. Each values array follows its own names order, so keep them
            ' aligned when editing either.
            Dim fieldNames() As String = {"sConnectToken", "include_data", "UUID", "eac_uuid", "site_UUID", "asset_UUID", "eam_UUID", "segment_UUID", "event_type_UUID", "event_object_id", "event_message_type_id", "min_gmt_created", "max_gmt_created", "max_return_results", "starting_row_index", "ending_row_index", "structure_only", "count_only"}
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                           0,
                                           event_message_UUID,
                                           eac_UUID,
                                           site_UUID,
                                           asset_UUID,
                                           eam_UUID,
                                           segment_UUID,
                                           event_type_UUID,
                                           event_object_id,
                                           event_message_type_id,
                                           min_gmt_created,
                                           max_gmt_created,
                                           max_return_results,
                                           starting_row_index,
                                           ending_row_index,
                                           convertCountOnly(structure_only),
                                           convertCountOnly(count_only)}
            Try
                ' row_count is forwarded ByRef, as getEventMsg also does, while
                ' getEventMsgUUIDList and getEventMsgUUIDListOnly keep the count in a local.
                dsReturn = processGetObjectRequest("getEventMsg", fieldNames, fieldValues, row_count)

                Return dsReturn
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads event messages filtered by uuid_list and the same optional filters, sending
        ''' include_data from include_data_value. The row count is discarded, and data_value is
        ''' returned as processGetObjectRequest gives it, without the decoding that getEventMsg
        ''' applies. Failures inside the Try return Nothing.
        ''' </summary>
        Public Function getEventMsgUUIDList(Optional ByVal include_data_value As Boolean = True,
                                             Optional ByVal uuid_list As String = "",
                                             Optional ByVal eac_UUID As String = "",
                                             Optional ByVal site_UUID As String = "",
                                             Optional ByVal asset_UUID As String = "",
                                             Optional ByVal segment_UUID As String = "",
                                             Optional ByVal eam_UUID As String = "",
                                             Optional ByVal event_type_UUID As String = "",
                                             Optional ByVal event_object_id As String = "",
                                             Optional ByVal event_message_type_id As String = "",
                                             Optional ByVal min_gmt_created As String = "",
                                             Optional ByVal max_gmt_created As String = "") As DataSet
            Dim includeData As Integer = 1
            Dim purposedDS As New DataSet
            If Not include_data_value Then
                'making  this false will only return the initial size of star down the record instead of loading the full data_value contents
                includeData = 0
            End If

            ' includeData is an Integer placed in a String array, so it is sent as "1" or "0". For
            ' example, include_data_value False yields "0".
            Dim fieldNames() As String = {"sConnectToken", "include_data", "uuid_list", "eac_uuid", "site_UUID", "asset_UUID", "segment_UUID", "eam_UUID", "event_type_UUID", "event_object_id", "event_message_type_id", "min_gmt_created", "max_gmt_created"}
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                           includeData,
                                           uuid_list,
                                           eac_UUID,
                                           site_UUID,
                                           asset_UUID,
                                           segment_UUID,
                                           eam_UUID,
                                           event_type_UUID,
                                           event_object_id,
                                           event_message_type_id,
                                           min_gmt_created,
                                           max_gmt_created}
            Dim rowCount As String = ""
            Try
                ' The fifth argument is passed explicitly as Nothing. getEventMsg does the same,
                ' while getEventMsgListWithNoData omits it.
                purposedDS = processGetObjectRequest("getEventMsg", fieldNames, fieldValues, rowCount, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try
            Return purposedDS
        End Function

        ''' <summary>
        ''' Takes the same filters as getEventMsgUUIDList but sends return_uuid_only as "1" in place
        ''' of include_data. The row count is discarded, and failures inside the Try return Nothing.
        ''' </summary>
        Public Function getEventMsgUUIDListOnly(Optional ByVal uuid_list As String = "",
                                             Optional ByVal eac_UUID As String = "",
                                             Optional ByVal site_UUID As String = "",
                                             Optional ByVal asset_UUID As String = "",
                                             Optional ByVal segment_UUID As String = "",
                                             Optional ByVal eam_UUID As String = "",
                                             Optional ByVal event_type_UUID As String = "",
                                             Optional ByVal event_object_id As String = "",
                                             Optional ByVal event_message_type_id As String = "",
                                             Optional ByVal min_gmt_created As String = "",
                                             Optional ByVal max_gmt_created As String = "") As DataSet
            Dim purposedDS As New DataSet

            Dim fieldNames() As String = {"sConnectToken", "return_uuid_only", "uuid_list", "eac_uuid", "site_UUID", "asset_UUID", "segment_UUID", "eam_UUID", "event_type_UUID", "event_object_id", "event_message_type_id", "min_gmt_created", "max_gmt_created"}
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                            "1",
                                            uuid_list,
                                            eac_UUID,
                                            site_UUID,
                                            asset_UUID,
                                            segment_UUID,
                                            eam_UUID,
                                            event_type_UUID,
                                            event_object_id,
                                            event_message_type_id,
                                            min_gmt_created,
                                            max_gmt_created}
            Dim rowCount As String = ""
            Try
                purposedDS = processGetObjectRequest("getEventMsg", fieldNames, fieldValues, rowCount, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try
            Return purposedDS
        End Function

        ''' <summary>
        ''' The general event message reader filters by message UUID, related object identifiers,
        ''' creation time bounds, a pending flag and a result cap. It then applies
        ''' unicodeDecodeDataColumn to data_value, the counterpart of the encoding call made by the
        ''' write methods here.
        ''' </summary>
        Public Function getEventMsg(Optional ByVal event_message_UUID As String = "",
                                     Optional ByVal eac_UUID As String = "",
                                     Optional ByVal site_UUID As String = "",
                                     Optional ByVal asset_UUID As String = "",
                                     Optional ByVal segment_UUID As String = "",
                                     Optional ByVal eam_UUID As String = "",
                                     Optional ByVal event_type_UUID As String = "",
                                     Optional ByVal event_object_id As String = "",
                                     Optional ByVal event_message_type_id As String = "",
                                     Optional ByVal min_gmt_created As String = "",
                                     Optional ByVal max_gmt_created As String = "",
                                     Optional ByVal structure_only As Boolean = False,
                                     Optional ByVal lc_ispending As String = "",
                                     Optional ByVal max_return_results As String = "",
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
            Dim dsReturn As New DataSet

            Dim fieldNames() As String = {"sConnectToken", "UUID", "eac_uuid", "site_UUID", "asset_UUID", "segment_UUID", "eam_UUID",
                                          "event_type_UUID", "event_object_id",
                                          "event_message_type_id", "min_gmt_created", "max_gmt_created",
                                          "structure_only", "lc_ispending", "max_return_results", "count_only"}
            Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                           event_message_UUID,
                                           eac_UUID,
                                           site_UUID,
                                           asset_UUID,
                                           segment_UUID,
                                           eam_UUID,
                                           event_type_UUID,
                                           event_object_id,
                                           event_message_type_id,
                                           min_gmt_created,
                                           max_gmt_created,
                                           convertCountOnly(structure_only),
                                           lc_ispending,
                                           max_return_results,
                                           convertCountOnly(count_only)}
            Try
                ' lc_ispending and max_return_results are sent exactly as given, empty string
                ' included; only the two Boolean flags pass through convertCountOnly.
                dsReturn = processGetObjectRequest("getEventMsg", fieldNames, fieldValues, row_count, Nothing)
                ' Decoding is limited to the q_belmemex_event_msg_list table. If the request or
                ' the decode throws, the method returns Nothing rather than a partly decoded
                ' DataSet.
                unicodeDecodeDataColumn(dsReturn, "data_value", "q_belmemex_event_msg_list")
            Catch ex As Exception
                Return Nothing
            End Try

            Return dsReturn

        End Function
        ''' <summary>
        ''' Writes event messages through the transferEventMsg procedure, but only when
        ''' isValidDatatable accepts the q_belmemex_event_msg_list table. Unlike createEventMsg it
        ''' does no site lookup and passes only the procedure name and DataSet to insertIntoDB.
        ''' </summary>
        Public Function transferEventMsg(ByRef incoming_dataset As DataSet) As Boolean
            Dim status As Boolean = False
            Const primaryTableName As String = "q_belmemex_event_msg_list"
            ' ds is another reference to the caller's DataSet, not a copy, so the DataSetName
            ' change below is visible to the caller.
            Dim ds As DataSet = incoming_dataset
            Try
                If isValidDatatable(ds, primaryTableName) = True Then
                    ds.DataSetName = "transfer_event_message"
                    ' Encoding is requested for data_value without a table name, whereas
                    ' createEventMsg names q_belmemex_event_msg_list.
                    unicodeEncodeDataColumn(ds, "data_value")
                    ' Status stays False when the table check fails. An exception from any step
                    ' is passed on to the caller.
                    status = insertIntoDB("transferEventMsg", ds)
                End If

            Catch ex As Exception
                Throw
            End Try
            Return status

        End Function
        ''' <summary>
        ''' Inserts event messages after validating the message table, encoding data_value and
        ''' looking up the site for site_code, whose enterprise_id is passed to insertIntoDB. The
        ''' fifth argument depends on HasLocalDB: the licensing serial number when it is True,
        ''' otherwise the first five characters of the site's site_id.
        ''' </summary>
        Public Function createEventMsg(ByRef incoming_dataset As DataSet,
                                        Optional ByRef return_dataset As DataSet = Nothing,
                                        Optional ByVal site_code As String = "") As Boolean
            Dim status As Boolean = False
            ' ds and incoming_dataset refer to the same DataSet, so encoding through
            ' incoming_dataset affects the rows that insertIntoDB later receives through ds.
            Dim ds As DataSet = incoming_dataset
            Dim primaryTableName As String = "q_belmemex_event_msg_list"
            Try
                If isValidDatatable(ds, primaryTableName) = True Then
                    'encode the data_value columns
                    unicodeEncodeDataColumn(incoming_dataset, "data_value", "q_belmemex_event_msg_list")
                    'now get the site information
                    Dim siteInfo As New DataSet
                    ' When the caller omits site_code, getSitesList is called with an empty
                    ' string. Only the first returned row is used.
                    siteInfo = getSitesList(site_code)
                    ' When the site lookup returns no rows, nothing is inserted and the result is
                    ' False. A result with no tables, or a failed lookup, throws, and the
                    ' exception is passed on to the caller.
                    If siteInfo.Tables(0).Rows.Count > 0 Then
                        Dim rowInfo As DataRow = siteInfo.Tables(0).Rows(0)
                        If HasLocalDB() Then
                            status = insertIntoDB("createEventMsg", ds, return_dataset, rowInfo("enterprise_id"),
                                                  _licensing.SerialNumber, True, , site_code)
                        Else
                            ' Left returns at most five characters: a site_id of "ABCDEFG" sends
                            ' "ABCDE", and a shorter one is sent whole.
                            status = insertIntoDB("createEventMsg", ds, return_dataset, rowInfo("enterprise_id"),
                                                  Left(rowInfo("site_id"), 5), True, , site_code)
                        End If

                        rowInfo = Nothing

                    End If
                End If

            Catch ex As Exception
                Throw
            End Try
            Return status
        End Function

        ''' <summary>
        ''' Deletes event messages. Unlike the other remove methods the DataSet is taken ByVal, but
        ''' renaming it still changes the caller's object because only the reference is copied.
        ''' </summary>
        Public Function removeEventMsg(ByVal incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_event_message"
                Return removeFromDB("removeEventMsg", incoming_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sends only the modified rows of event_message_dataset to the editEventMsg procedure
        ''' through updateDB, encoding their data_value first. Added and deleted rows are not
        ''' included.
        ''' </summary>
        Public Function editEventMsg(ByRef event_message_dataset As DataSet,
                                      Optional ByVal selected_site As String = "") As Boolean
            Dim bln_Success As Boolean = False
            Dim ds As DataSet
            ' GetChanges runs outside the Try, so a Nothing argument throws to the caller instead
            ' of returning False. It returns Nothing when no row is modified.
            ds = event_message_dataset.GetChanges(DataRowState.Modified)
            Try
                ' With no modified rows nothing is sent and the method still returns True.
                If ds IsNot Nothing Then
                    ds.DataSetName = "update_event_message"
                    unicodeEncodeDataColumn(ds, "data_value")
                    updateDB("editEventMsg", ds, False, False, selected_site)
                End If
                ' updateDB is called as a statement, so True here only means that no exception
                ' occurred.
                bln_Success = True
            Catch ex As Exception
                bln_Success = False
            End Try

            Return bln_Success
        End Function
        '===============================================================================================================================
#Region "Belmemex_segment_meas_location"
        ''' <summary>
        ''' Reads measurement location fields for one asset type id through their own procedure;
        ''' failures are rethrown.
        ''' </summary>
        Public Function getMeasLocationFieldsByBelmemexAssetType(ByVal belmemex_as_type_id As String,
                                                              Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet

            Dim purposedDS As New DataSet
            Try

                Dim fieldNames() As String = {"sConnectToken",
                                              "belmemex_as_type_id", "count_only"}
                Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                               belmemex_as_type_id,
                                               convertCountOnly(count_only)}

                purposedDS = getList("getMeasLocationFieldsByBelmemexAssetType", fieldNames, fieldValues, row_count)

            Catch ex As Exception
                Throw ex
            End Try

            Return purposedDS
        End Function

        ''' <summary>
        ''' Reads segment measurement locations, with both segment and asset type id optional. The
        ''' by-key removal overload below calls this with structure_only and count_only left False.
        ''' </summary>
        Public Function getSegmentMeasLocation(Optional ByVal segment_uuid As String = "",
                                                Optional ByVal belmemex_as_type_id As String = "",
                                                Optional ByVal structure_only As Boolean = False,
                                                Optional ByVal count_only As Boolean = False,
                                                Optional ByRef row_count As String = "") As DataSet

            Dim purposedDS As New DataSet
            Try

                Dim fieldNames() As String = {"sConnectToken", "segment_uuid", "belmemex_as_type_id", "structure_only", "count_only"}
                Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, belmemex_as_type_id, convertCountOnly(structure_only), convertCountOnly(count_only)}

                purposedDS = getList("getSegmentMeasLocation", fieldNames, fieldValues, row_count)

            Catch ex As Exception
                Throw ex
            End Try

            Return purposedDS
        End Function

        ''' <summary>
        ''' Same insert pattern as createAssetEvent, labelled insert_segment_meas_location; any
        ''' exception gives False.
        ''' </summary>
        Public Function createSegmentMeasLocation(ByRef incoming_dataset As DataSet,
                                                   Optional ByRef return_dataset As DataSet = Nothing,
                                                   Optional ByVal site_code As String = "") As Boolean
            Dim status As Boolean = False

            Try
                incoming_dataset.DataSetName = "insert_segment_meas_location"
                status = insertIntoDB("createSegmentMeasLocation", incoming_dataset, return_dataset, , , True, , site_code)

            Catch ex As Exception
                status = False
            End Try

            Return status
        End Function

        ''' <summary>
        ''' Deletes the rows in the given DataSet after renaming it; failures are rethrown.
        ''' </summary>
        Public Function removeSegmentMeasLocation(ByRef incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_segment_meas_location"
                Return removeFromDB("removeSegmentMeasLocation", incoming_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Removes by key: it fetches matching rows with getSegmentMeasLocation, then passes the
        ''' whole fetched DataSet to the DataSet overload, which is chosen because scratchDS is
        ''' typed DataSet.
        ''' </summary>
        Public Function removeSegmentMeasLocation(ByVal segment_uuid As String, Optional ByVal belmemex_as_type_id As String = "") As Boolean
            Dim scratchDS As New DataSet
            Dim successTF As Boolean = False
            Try
                scratchDS = getSegmentMeasLocation(segment_uuid, belmemex_as_type_id)
                ' A result with no tables throws here and ends as False.
                If scratchDS.Tables(0).Rows.Count > 0 Then
                    successTF = removeSegmentMeasLocation(scratchDS)
                Else
                    successTF = True ' record does not exist
                End If
            Catch ex As Exception
                ' Unlike the DataSet overload, this one reports every failure, including an
                ' exception rethrown by that overload, as False.
                successTF = False
            End Try
            Return successTF
        End Function

        ''' <summary>
        ''' Reads prior severity rank rows for an asset through the
        ''' getTimeSeriesDataPriorSeverityRank procedure, whose name differs from this method's. The
        ''' result goes through MultiLang.TranslateDataset before it is returned, and any failure
        ''' returns Nothing.
        ''' </summary>
        Public Function getTimeSeriesPriorSeverityRank(ByVal asset_uuid As String,
                                                      Optional ByVal count_only As Boolean = False,
                                                      Optional ByRef row_count As String = "") As DataSet
            Try

                Dim fieldNames() As String = {"sConnectToken", "asset_uuid", "count_only"}
                Dim fieldValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(),
                                               asset_uuid, convertCountOnly(count_only)}
                Dim ds = getList("getTimeSeriesDataPriorSeverityRank", fieldNames, fieldValues, row_count)
                Return MultiLang.TranslateDataset(ds)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function removeTimeSeriesPriorSeverityRank(ByVal asset_uuid As String) As Boolean
            Try
                ' When the lookup fails it returns Nothing, so the Tables access below throws and
                ' that exception is rethrown.
                Dim scratchDS As DataSet = getTimeSeriesPriorSeverityRank(asset_uuid)
                If scratchDS.Tables(0).Rows.Count > 0 Then
                    Return removeTimeSeriesPriorSeverityRank(scratchDS)
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sets delete_time_series_prior_severity_rank on the caller's DataSet before removeFromDB
        ''' runs; failures are rethrown.
        ''' </summary>
        Public Function removeTimeSeriesPriorSeverityRank(ByRef incoming_dataset As DataSet) As Boolean
            Try
                incoming_dataset.DataSetName = "delete_time_series_prior_severity_rank"
                Return removeFromDB("removeTimeSeriesPriorSeverityRank", incoming_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts prior severity rank rows after forcing the first table's name to the one
        ''' isValidDatatable then checks for. The empty Catch turns every exception into False,
        ''' including a DataSet with no tables or a failing insert.
        ''' </summary>
        Public Function createTimeSeriesPriorSeverityRank(ByRef incoming_dataset As DataSet) As Boolean
            Dim status As Boolean = False
            Dim ds As DataSet = incoming_dataset
            Try
                ds.DataSetName = "insert_time_series_prior_severity_rank"
                ' Renaming comes before the check, so a first table under any other name is
                ' checked under this name. Other tables keep their names.
                ds.Tables(0).TableName = "q_belmemex_time_series_prior_severity_rank"
                Const primaryTableName As String = "q_belmemex_time_series_prior_severity_rank"
                'only insert into DB if the dataset and table are valid
                If isValidDatatable(ds, primaryTableName) Then
                    status = insertIntoDB("createTimeSeriesPriorSeverityRank", ds)
                End If
            Catch ex As Exception
            End Try
            Return status
        End Function

#End Region
    End Class
End Namespace
