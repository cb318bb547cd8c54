' Wraps calls to named remote interface methods as DataSet-returning reads and Boolean-returning
' inserts for assets, messages, schedules and reference tables. Each call pairs a list of
' parameter names with a list of values matched by position. The lists go through getList or
' processGetObjectRequest, or straight into buildInterfaceReqXML. The request then goes through
' _ISOAP when _connectToken.isWebServices is set, or to _PDS otherwise, and the reply string is
' checked and turned into a DataSet. The transfer methods first rewrite binary columns as Base64
' text and set DataSetName, then hand the dataset to insertIntoDB, adding _licensing.SerialNumber
' only when isLocal() is true.
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

    ''' <summary>
    ''' row_count is ByRef so the value handed on to getList can come back to the caller; count_only
    ''' asks for a count instead of the full list.
    ''' </summary>
    Public Function getAssetsListbySite(site_code As String, Optional asset_UUID As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Try
            ' The names here and the values in arg_str_list are matched by index, so both arrays
            ' must keep the same length and order.
            Dim param_str_list() As String = {"sConnectToken", "segment_site", "asset_UUID", "count_only"}
            ' convertCountOnly turns the Boolean into the string form the interface expects,
            ' because every value in the list is a String.
            Dim arg_str_list() As String = {_connectToken.GetSqlAuthenticationConnectionString, site_code, asset_UUID, convertCountOnly(count_only)}
            Return Me.getList("getAssetsListbySite", param_str_list, arg_str_list, row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Any failure gives 0 rather than an exception. This covers an empty result with no row, a
    ''' missing column, or a value that cannot become an Integer.
    ''' </summary>
    Public Function getAssetHealthLevelID(asset_org_site As String, asset_UUID As String) As Integer

        Dim health_level As Integer
        Try

            ' The lookup goes through getAssetsList with an empty first argument, so only
            ' asset_UUID narrows the result.
            Dim assets_ds As DataSet = Me.getAssetsList("", asset_UUID)
            ' Only the first row of the first table is read; if the UUID matches several rows, the
            ' rest are ignored.
            health_level = assets_ds.Tables(0).Rows(0).Item("lc_health_level_id")

        Catch ex As Exception
            health_level = 0
        End Try
        Return health_level
    End Function

    ''' <summary>
    ''' Builds the request by hand rather than through getList, so the caller gets a DataSet that
    ''' has passed through the same status checks and is then translated.
    ''' </summary>
    Public Function getTableTemplate(table_name As String) As DataSet

        Dim retDS As New DataSet
        Dim methodName As String = "getTableTemplate"
        Dim return_string As String
        Dim return_XML As XmlDocument
        ' ArrayList.ToArray(GetType(String)) below turns these lists into String arrays for
        ' buildInterfaceReqXML; the two lists pair up by position.
        Dim paramList As New ArrayList({"sConnectToken", "table_name"})
        Dim argList As New ArrayList({_connectToken.GetSqlAuthenticationConnectionString, table_name})

        Try

            return_XML = buildInterfaceReqXML("belmemex_interface", methodName,
                                                paramList.ToArray(GetType(String)),
                                                argList.ToArray(GetType(String)))
            ' The same request XML is used on both paths: the SOAP call also gets the method name
            ' and the connection string, while the _PDS call takes only the XML.
            If _connectToken.isWebServices Then
                return_string = _ISOAP.runSoapInterface("getTableTemplate", return_XML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_string = _PDS.getTableTemplate(return_XML).InnerXml
            End If

            ' Both checks run on the raw reply before it is parsed, so a failed call is reported
            ' before buildReturnDataset sees it.
            checkForWebServicesReturnValues(return_string)
            checkReturnStatus(return_string)
            ' Merging into a new DataSet keeps retDS valid even when buildReturnDataset gives back
            ' several tables.
            retDS.Merge(buildReturnDataset(return_string))

            ' Only the template is passed through MultiLang.TranslateDataset; the raw merged set
            ' is never returned.
            Return Global.belmemex.util.MultiLang.TranslateDataset(retDS)

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' The test types are sent as the XML of the caller's dataset in a "data" node of the request.
    ''' An invalid dataset returns Nothing before any request is built or sent.
    ''' </summary>
    Public Function getTestSetupByTestType(asset_org_site As String, asset_UUID As String, test_type_list_dataset As DataSet) As DataSet

        Dim retDS As New DataSet
        Dim methodName As String = "getTestSetupByTestType"
        Dim return_XML As XmlDocument

        Dim paramList As New ArrayList({"sConnectToken", "asset_org_site", "asset_UUID"})
        Dim argList As New ArrayList({_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID})

        ' isValidDataset decides whether there is anything to ask for; on failure the method
        ' returns Nothing, not an empty DataSet.
        If Not Global.belmemex.util.General.isValidDataset(test_type_list_dataset) Then
            Return Nothing
        End If

        return_XML = buildInterfaceReqXML("belmemex_interface", methodName,
                                            paramList.ToArray(GetType(String)),
                                            argList.ToArray(GetType(String)))

        'use DataSetName to build the table nodes in the data request
        buildNode(return_XML, methodName & "_req", "data", test_type_list_dataset.GetXml)

        ' Only the send and parse steps sit inside the Try; building the request above runs
        ' outside it, so errors there propagate as they are.
        Try
            Dim return_string As String
            If _connectToken.isWebServices Then
                return_string = _ISOAP.runSoapInterface("getTestSetupByTestType", return_XML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_string = _PDS.getTestSetupByTestType(return_XML).InnerXml
            End If
            checkForWebServicesReturnValues(return_string)
            checkReturnStatus(return_string)
            retDS.Merge(buildReturnDataset(return_string))
        Catch ex As Exception
            Throw ex
        End Try

        ' Translation runs after the Try, on the merged result, once both return checks have
        ' passed.
        Return Global.belmemex.util.MultiLang.TranslateDataset(retDS)

    End Function
    Public Function getMeasLocResolutionList(Optional belmemex_mloc_type_id As Integer = -1) As DataSet

        Try
            Dim param_str_list() As String = {"sConnectToken", "belmemex_mloc_type_id"}
            ' belmemex_mloc_type_id is an Integer put into a String array, so it is converted to
            ' text; for example 3 is sent as "3".
            Dim arg_str_list() As String = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_mloc_type_id}
            ' -1 means no type filter. The lists are cut down to the token alone so that
            ' belmemex_mloc_type_id is not sent at all.
            If belmemex_mloc_type_id = -1 Then
                ' ReDim with upper bound 0 leaves one-element arrays and drops the old contents,
                ' so both entries are set again below.
                ReDim param_str_list(0), arg_str_list(0)
                param_str_list(0) = "sConnectToken"
                arg_str_list(0) = _connectToken.GetSqlAuthenticationConnectionString
            End If
            Return Me.getList("getMeasLocResolutionList", param_str_list, arg_str_list)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Failures are swallowed: retDS stays Nothing when getList throws, so callers must check for
    ''' Nothing rather than catch. The remote method name used below differs from this method's
    ''' name.
    ''' </summary>
    Public Function getRefAssetTypeList(as_type_code As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim retDS As DataSet = Nothing
        Dim param_str_list() As String = {"sConnectToken", "as_type_code", "count_only"}
        Dim arg_str_list() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_type_code, convertCountOnly(count_only)}
        Try
            retDS = Me.getList("getAdvAssetSearchParams_1", param_str_list, arg_str_list, row_count)
        Catch ex As Exception
        End Try

        Return retDS

    End Function
    ''' <summary>
    ''' Sends a whole reference dataset, both data and schema, as one insert request with an
    ''' optional filter. It returns True only when both return checks pass; any exception goes back
    ''' to the caller.
    ''' </summary>
    Public Function insertDataSyncRefTable(ByRef dataset_to_insert As DataSet, Optional filter_including_where As String = "") As Boolean
        ' The first pair puts the interface method name into the request as a parameter, alongside
        ' the connection string and the filter.
        Dim a_list() As String = {"interface", "sConnectToken", "whereClause"}
        Dim b_list() As String = {"insertDataSyncRefTable", _connectToken.GetSqlAuthenticationConnectionString, filter_including_where}
        Dim xmlDoc As XmlDocument
        Dim result_string As String

        'Need to strip out datetime bug the dataset so that the schema is correct. Need to strip out the datetime bug.
        'If the schema is not strict to begin with then the xsd will not be created with a binary base64 item type.
        'Also need to convert all the single arrays to base64 encoded strings otherwise we get decimals separaters and brakets occuring in the XML
        'Note, reader and writer of data is dependent on this
        Global.belmemex.util.General.stripDisplayTimes(dataset_to_insert)
        ' Both helpers run before GetXml and GetXmlSchema, so the XML and schema sent below
        ' reflect their changes to dataset_to_insert.
        Global.belmemex.util.General.convertSinglestoBase64(dataset_to_insert, "raw_data")

        xmlDoc = buildInterfaceReqXML("belmemex_interface", "insertDataSyncRefTable", a_list, b_list)
        '----add reference dataset date to the request xml in the data/schema nodes
        buildNode(xmlDoc, "insertDataSyncRefTable_req", "data", dataset_to_insert.GetXml)
        ' The schema is sent as well as the data so the receiver can rebuild column types,
        ' including the Base64 raw_data column, instead of reading everything as text.
        buildNode(xmlDoc, "insertDataSyncRefTable_req", "schema", dataset_to_insert.GetXmlSchema)

        Try
            If _connectToken.isWebServices Then
                result_string = _ISOAP.runSoapInterface("insertDataSyncRefTable", xmlDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                result_string = _PDS.insertDataSyncRefTable(xmlDoc).InnerXml
            End If
            checkForWebServicesReturnValues(result_string)
            checkReturnStatus(result_string)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' asset_org_site and org_agent_site are accepted but sent as empty strings; rstat_type_code
    ''' defaults to "1". Any failure returns Nothing.
    ''' </summary>
    Public Function getAssetDataSyncMessageIDList(Optional asset_org_site As String = "", Optional site_code As String = "", Optional asset_UUID As String = "", Optional msg_type_id As String = "", Optional org_agent_site As String = "", Optional agent_uuid As String = "",
                                            Optional min_gmt_created As String = "", Optional max_gmt_created As String = "", Optional rstat_type_code As String = "1") As DataSet
        ' The order of names differs from the parameter order (site_code before asset_org_site),
        ' so values in arg_str_array follow this list, not the signature.
        Dim param_str_array() As String = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "msg_type_id", "org_agent_site", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim arg_str_array() As String = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, "", asset_UUID, msg_type_id, "", agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        ' row_count is a local here, so any count the request fills in is not returned to the
        ' caller.
        Dim row_count As String = ""
        Try
            getAssetDataSyncMessageIDList = processGetObjectRequest("getAssetDataSyncMessageIDList", param_str_array, arg_str_array, row_count)
        Catch ex As Exception
            getAssetDataSyncMessageIDList = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Has the same parameter layout and error handling as getAssetDataSyncMessageIDList; only the
    ''' remote method name differs.
    ''' </summary>
    Public Function getAssetSceduleMessageIDList(Optional asset_org_site As String = "", Optional site_code As String = "", Optional asset_UUID As String = "", Optional msg_type_id As String = "", Optional org_agent_site As String = "", Optional agent_uuid As String = "",
                                            Optional min_gmt_created As String = "", Optional max_gmt_created As String = "", Optional rstat_type_code As String = "1") As DataSet
        Dim param_str_array() As String = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "msg_type_id", "org_agent_site", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim arg_str_array() As String = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, "", asset_UUID, msg_type_id, "", agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        Dim row_count As String = ""
        Try
            getAssetSceduleMessageIDList = processGetObjectRequest("getAssetSceduleMessageIDList", param_str_array, arg_str_array, row_count)
        Catch ex As Exception
            getAssetSceduleMessageIDList = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike the two methods above, there is no site_code parameter, so the name and value arrays
    ''' hold nine entries, not ten.
    ''' </summary>
    Public Function getAsSceduleAndAuditMessageIDList(Optional asset_org_site As String = "", Optional asset_UUID As String = "", Optional msg_type_id As String = "", Optional org_agent_site As String = "", Optional agent_uuid As String = "",
                                            Optional min_gmt_created As String = "", Optional max_gmt_created As String = "", Optional rstat_type_code As String = "1") As DataSet
        Dim param_str_array() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "msg_type_id", "org_agent_site", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim arg_str_array() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, msg_type_id, "", agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        Dim row_count As String = ""
        Try
            getAsSceduleAndAuditMessageIDList = processGetObjectRequest("getAsSceduleAndAuditMessageIDList", param_str_array, arg_str_array, row_count)
        Catch ex As Exception
            getAsSceduleAndAuditMessageIDList = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The message list travels as the XML of msg_list_dataset in the request's "data" node. Every
    ''' failure, including a Nothing msg_list_dataset, returns Nothing. row_count is never set here.
    ''' </summary>
    Public Function getMessageDatasetByMsgList(msg_list_dataset As DataSet, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim paramList() As String = {"sConnectToken", "count_only"}
        Dim argList() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}
        Dim retDS As DataSet = New DataSet
        Dim methodName As String = "getMessageDatasetByMsgList"
        Dim return_string As String
        Dim return_XML As XmlDocument
        Try
            return_XML = buildInterfaceReqXML("belmemex_interface", methodName,
                                          paramList,
                                          argList)
            'use DataSetName to build the table nodes in the data request
            buildNode(return_XML, methodName & "_req", "data", msg_list_dataset.GetXml)

            If _connectToken.isWebServices Then
                return_string = _ISOAP.runSoapInterface("getMessageDatasetByMsgList", return_XML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_string = _PDS.getMessageDatasetByMsgList(return_XML).InnerXml
            End If
            checkForWebServicesReturnValues(return_string)
            checkReturnStatus(return_string)
            retDS.Merge(buildReturnDataset(return_string))
        Catch
            retDS = Nothing
        End Try
        Return retDS
    End Function
    ''' <summary>
    ''' Works like getMessageDatasetByMsgList but calls the schedule message method; the rules for
    ''' Nothing and row_count are the same.
    ''' </summary>
    Public Function getScheduleMessageDatasetByMsgList(msg_list_dataset As DataSet, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim paramList() As String = {"sConnectToken", "count_only"}
        Dim argList() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}
        Dim retDS As DataSet = New DataSet
        Dim methodName As String = "getScheduleMessageDatasetByMsgList"
        Dim return_string As String
        Dim return_XML As XmlDocument
        Try
            return_XML = buildInterfaceReqXML("belmemex_interface", methodName,
                                          paramList,
                                          argList)
            'use DataSetName to build the table nodes in the data request
            buildNode(return_XML, methodName & "_req", "data", msg_list_dataset.GetXml)

            If _connectToken.isWebServices Then
                return_string = _ISOAP.runSoapInterface("getScheduleMessageDatasetByMsgList", return_XML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_string = _PDS.getScheduleMessageDatasetByMsgList(return_XML).InnerXml
            End If
            checkForWebServicesReturnValues(return_string)
            checkReturnStatus(return_string)
            retDS.Merge(buildReturnDataset(return_string))
        Catch
            retDS = Nothing
        End Try
        Return retDS
    End Function
    ''' <summary>
    ''' Returns False without changes when q_belmemex_datasync_msg_list is not valid. Otherwise the
    ''' binary data_value column is replaced by a Base64 text column of the same name, and the
    ''' result of insertIntoDB is returned.
    ''' </summary>
    Public Function transferAssetMsg(ByRef asset_message_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        transferAssetMsg = False
        With asset_message_dataset
            Dim table_name As String = "q_belmemex_datasync_msg_list"
            Try
                If Global.belmemex.util.General.isValidDatatable(asset_message_dataset, table_name) Then
                    'fix talk between VB5 and .net Soapformatter and the data_value types
                    .Tables(table_name).Columns.Add("data_value_temp")
                    For i As Integer = 0 To .Tables(table_name).Rows.Count - 1
                        With .Tables(table_name).Rows.Item(i)
                            ' Each byte array becomes Base64 text; for example bytes 1,2,3 become
                            ' "AQID". A DBNull data_value fails the CType cast and jumps to the
                            ' Catch.
                            .Item("data_value_temp") = Convert.ToBase64String(CType(.Item("data_value"), Byte()))
                        End With
                    Next
                    ' Removing and renaming moves data_value to the last position in the table, so
                    ' code that reads columns by index sees a different layout.
                    .Tables(table_name).Columns.Remove("data_value")
                    .Tables(table_name).Columns("data_value_temp").ColumnName = "data_value"
                    ' The receiver is given this DataSetName together with the method name to
                    ' choose how to handle the insert.
                    .DataSetName = "insert_message_without_blob_data"
                    ' A local connection passes _licensing.SerialNumber as the fifth argument; the
                    ' remote call leaves it out. Both leave the fourth argument out and pass True
                    ' last.
                    If isLocal() Then
                        transferAssetMsg = Me.insertIntoDB("transferAssetMsg", asset_message_dataset, return_dataset,,
                                                      _licensing.SerialNumber, True)
                    Else
                        transferAssetMsg = Me.insertIntoDB("transferAssetMsg", asset_message_dataset, return_dataset,,,
                                                           True)
                    End If
                End If
            Catch ex As Exception
                ' Removes the temporary column only if the failure came before the rename. After
                ' the rename no data_value_temp remains, and the dataset keeps its Base64 column.
                ' The return value stays False.
                If Not asset_message_dataset Is Nothing AndAlso .Tables.Contains(table_name) AndAlso .Tables(table_name).Columns.Contains("data_value_temp") Then
                    .Tables(table_name).Columns.Remove("data_value_temp")
                End If
            End Try
        End With
    End Function
    ''' <summary>
    ''' The asset is sent under the name "UUID", and asset_org_site is sent as an empty string. Any
    ''' failure returns Nothing; ws_url is passed by name to processGetObjectRequest.
    ''' </summary>
    Public Function getSpaAlarmRegTableByAssetID(asset_org_site As String, asset_UUID As String, Optional lc_is_Pending As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ws_url As String = "") As DataSet

        Dim arg_names As String() = {"sConnectToken", "asset_org_site", "UUID", "lc_isPending", "count_only"}
        Dim arg_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, lc_is_Pending, convertCountOnly(count_only)}
        Dim spa_settings_dataset As New DataSet

        Try
            spa_settings_dataset = Me.processGetObjectRequest("getSpaAlarmRegTableByAssetID", arg_names, arg_list, row_count, ws_url:=ws_url)

        Catch ex As Exception
            spa_settings_dataset = Nothing
        End Try

        Return spa_settings_dataset

    End Function
    ''' <summary>
    ''' structure_only is encoded with convertCountOnly like count_only. Both are sent as flags to
    ''' the remote method alongside the optional time and section filters.
    ''' </summary>
    Public Function getBelmeMexSpaPeakTable(asset_org_site As String, asset_UUID As String, Optional test_type_id As String = "", Optional belmemex_as_sect_id As String = "",
                                        Optional min_gmt_event As String = "", Optional max_gmt_event As String = "",
                                         Optional count_only As Boolean = False, Optional ByRef row_count As String = "",
                                         Optional ByRef data_definition_dataset As DataSet = Nothing, Optional structure_only As Boolean = False, Optional ws_url As String = "") As DataSet

        Try
            Dim arg_names As String() = {"sConnectToken", "asset_org_site", "UUID", "test_type_id", "belmemex_as_sect_id", "min_gmt_event", "max_gmt_event", "count_only", "structure_only"}
            Dim arg_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID,
                                        test_type_id, belmemex_as_sect_id, min_gmt_event, max_gmt_event, convertCountOnly(count_only), convertCountOnly(structure_only)}
            ' data_definition_dataset is passed by position only when the caller supplied one;
            ' otherwise it is left out so processGetObjectRequest uses its own default.
            If Not data_definition_dataset Is Nothing Then
                Return processGetObjectRequest("getBelmeMexSpaPeakTable", arg_names, arg_list, row_count, data_definition_dataset, ws_url)
            Else
                Return processGetObjectRequest("getBelmeMexSpaPeakTable", arg_names, arg_list, row_count, ws_url:=ws_url)
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Sets DataSetName before the validity check, so the name changes even when the method then
    ''' returns False. Any exception also gives False.
    ''' </summary>
    Public Function transferAssetMsgBlobData(ByRef blob_data_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        transferAssetMsgBlobData = False

        With blob_data_dataset
            Try
                blob_data_dataset.DataSetName = "insert_message_blob_data"
                Dim table_name As String = "q_belmemex_msg_blob_data"
                If Global.belmemex.util.General.isValidDatatable(blob_data_dataset, table_name) Then
                    If isLocal() Then
                        ' Uses the lower-case method name "transferassetblobdata". The serial
                        ' number is added only on a local connection, as in transferAssetMsg.
                        transferAssetMsgBlobData = Me.insertIntoDB("transferassetblobdata", blob_data_dataset, return_dataset,,
                                                      _licensing.SerialNumber, True)
                    Else
                        transferAssetMsgBlobData = Me.insertIntoDB("transferassetblobdata", blob_data_dataset, return_dataset,,,
                                                                   True)
                    End If
                End If

            Catch ex As Exception
                transferAssetMsgBlobData = False
            End Try
        End With
    End Function
    ''' <summary>
    ''' include_image is encoded with convertCountOnly, the same as count_only, so both travel as
    ''' string flags; exceptions are rethrown.
    ''' </summary>
    Public Function getAsScheduleAndAuditDataset(asset_org_site As String, asset_UUID As String, Optional include_image As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ws_url As String = "") As DataSet
        Try
            Dim arg_names As String() = {"sConnectToken", "asset_org_site", "asset_UUID", "include_image", "count_only"}
            Dim arg_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(include_image), convertCountOnly(count_only)}
            Return processGetObjectRequest("getAsScheduleAndAuditDataset", arg_names, arg_list, row_count, ws_url:=ws_url)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Goes on when either as_schedule or as_schedule_audit is valid, then rewrites schedule_detail
    ''' in as_schedule as Base64 text. Any exception, including a missing as_schedule table, gives
    ''' False.
    ''' </summary>
    Public Function transferAsScheduleAndAuditMsg(ByRef as_schedule_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        transferAsScheduleAndAuditMsg = False
        With as_schedule_dataset
            Try
                as_schedule_dataset.DataSetName = "insert_schedule_and_audit_msgs"
                If Global.belmemex.util.General.isValidDatatable(as_schedule_dataset, "as_schedule") OrElse Global.belmemex.util.General.isValidDatatable(as_schedule_dataset, "as_schedule_audit") Then
                    With as_schedule_dataset
                        ' The column is added whatever the row count; it holds the Base64 text
                        ' until the rename below.
                        .Tables("as_schedule").Columns.Add("schedule_detail_temp")
                    End With
                    For i As Integer = 0 To as_schedule_dataset.Tables("as_schedule").Rows.Count - 1
                        With as_schedule_dataset.Tables("as_schedule").Rows.Item(i)
                            ' Rows with a DBNull schedule_detail are skipped, so their new column
                            ' stays DBNull instead of failing the byte cast.
                            If Not .Item("schedule_detail") Is DBNull.Value Then
                                .Item("schedule_detail_temp") = Convert.ToBase64String(CType(.Item("schedule_detail"), Byte()))
                            End If
                        End With
                    Next
                    With as_schedule_dataset
                        ' After this swap schedule_detail is a text column at the end of the
                        ' table, and the original binary column no longer exists in the caller's
                        ' dataset.
                        .Tables("as_schedule").Columns.Remove("schedule_detail")
                        .Tables("as_schedule").Columns("schedule_detail_temp").ColumnName = "schedule_detail"
                    End With
                    ' Same local/remote split as the other transfer methods: only a local
                    ' connection adds _licensing.SerialNumber.
                    If isLocal() Then
                        transferAsScheduleAndAuditMsg = Me.insertIntoDB("transferAsScheduleAndAuditMsg", as_schedule_dataset, return_dataset,,
                                                       _licensing.SerialNumber, True)
                    Else
                        transferAsScheduleAndAuditMsg = Me.insertIntoDB("transferAsScheduleAndAuditMsg", as_schedule_dataset, return_dataset,,,
                                                        True)
                    End If
                End If
            Catch ex As Exception
                transferAsScheduleAndAuditMsg = False
            End Try
        End With
    End Function
    ''' <summary>
    ''' table_list is one semicolon-separated string sent as a single value. The default names four
    ''' agent tables. Nothing is returned; a failed status check or send raises an exception to the
    ''' caller.
    ''' </summary>
    Public Sub clearAgentAssignmentTables(Optional table_list As String = "agent_on_site;agent_on_group;agent_group_on_site;agent_group")
        Dim param_list As String() = {"sConnectToken", "table_list"}
        Dim arg_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, table_list}
        Dim methodName As String = "clearAgentAssignmentTables"

        Try
            Dim return_XML As XmlDocument = buildInterfaceReqXML("belmemex_interface", methodName,
                                                param_list,
                                                arg_list)
            Dim return_string As String
            If _connectToken.isWebServices Then
                return_string = _ISOAP.runSoapInterface("clearAgentAssignmentTables", return_XML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_string = _PDS.clearAgentAssignmentTables(return_XML).InnerXml
            End If
            ' These checks are the only sign of success here, since the reply itself is discarded.
            checkForWebServicesReturnValues(return_string)
            checkReturnStatus(return_string)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first cell of the first result table as text. Any failure, whether no table, no
    ''' row, a null result or a failed request, gives an empty string.
    ''' </summary>
    Public Function getTableLastGMTUpdateTime(table_name As String) As String
        Dim param_list() As String = {"sConnectToken", "tableName"}
        Dim arg_list() As String = {_connectToken.GetSqlAuthenticationConnectionString, table_name}
        Dim methodName As String = "getTableLastGMTUpdateTime"
        Dim return_value As String = ""
        Try
            Dim r_dataset As DataSet = processGetObjectRequest(methodName, param_list, arg_list)
            ' Item(0) is assigned to a String, so a non-text value is converted; a DBNull cell
            ' fails the conversion and leads to the empty-string result.
            return_value = r_dataset.Tables(0).Rows(0).Item(0)
        Catch
            return_value = ""
        End Try
        Return return_value
    End Function
End Class
End Namespace
