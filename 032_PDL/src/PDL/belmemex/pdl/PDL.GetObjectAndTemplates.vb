' Fetches asset, model, segment, message and channel datasets and templates from a back end, and
' inserts asset messages. Nearly every getter builds two parallel arrays of parameter names and
' values, with the connection string always first, and passes them with an interface name to
' processGetObjectRequest. That method wraps them in a request XML and sends it either through the
' SOAP interface or straight to the data service, depending on the connect token. It then turns
' the returned XML into a DataSet, adds display times when a timezone is set, optionally fills a
' data-definition dataset, and translates the result. Callers differ in error handling: some
' rethrow, some return Nothing, and some report the error and return Nothing.
Option Explicit On
Imports BELMEMEX.Util
Imports System.Xml

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable

        ''' <summary>
        ''' Shared pipeline for the getters that follow. The interface name picks the back-end
        ''' operation, and param_names(i) is paired with param_values(i), so both arrays must have
        ''' the same length and order. row_count is ByRef and is filled while the return dataset is
        ''' built. data_definition_dataset is filled only when the caller passes one in. ws_url is
        ''' used only on the web-services path.
        ''' </summary>
        Private Function processGetObjectRequest(interface_name As String, param_names() As String, param_values() As String, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing, Optional ws_url As String = "") As Data.DataSet

            Try
                ' The request root is always "belmemex_interface"; interface_name and the
                ' parameter pairs supply the rest of the request.
                Dim req_xml As XmlDocument = buildInterfaceReqXML("belmemex_interface", interface_name, param_names, param_values)

                Dim retStr As String
                ' The same request XML goes to either transport, and only its InnerXml string is
                ' kept, so both paths feed identical parsing below.
                If _connectToken.isWebServices Then
                    retStr = _ISOAP.runSoapInterface("getObject", req_xml, ws_url, _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    retStr = _PDS.getObject(req_xml).InnerXml
                End If

                ' The raw return string is checked before any dataset is built from it.
                checkForWebServicesReturnValues(retStr)

                Dim ds As New Data.DataSet
                ' row_count receives its value here, so callers that pass count_only = True still
                ' read the count through this ByRef argument.
                ds = buildReturnDataset(retStr, row_count)
                ' Display times are added only when a timezone is set on this object. Otherwise
                ' the dataset keeps only the values returned by the back end.
                If _pdoTimezone IsNot Nothing Then
                    General.addDisplayTimes(ds, _pdoTimezone)
                End If

                If data_definition_dataset IsNot Nothing Then
                    ' The definition is built from the same raw string as the data, before
                    ' translation, so it reflects the back end's untranslated content.
                    buildDataDefinition(retStr, data_definition_dataset)
                End If

                ' Translation is the last step, so it also covers any display-time columns added
                ' above.
                ds = MultiLang.TranslateDataset(ds)
                Return ds

            Catch ex As Exception
                ' Every failure in the pipeline reaches the caller. Wrappers that want a Nothing
                ' result must catch it themselves.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' This function gets database structure to be used on the assets search page
        ''' </summary>
        Function getAdvAssetSearchParams(Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            ' Names and values are matched by position. Adding a parameter means inserting it at
            ' the same index in both arrays.
            Dim param_names() As String = {"sConnectToken", "count_only"}
            ' The Boolean is turned into the string form the back end expects by convertCountOnly;
            ' the same helper is used for every Boolean flag in this file.
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}

            Return processGetObjectRequest("getAdvAssetSearchParams", param_names, param_values, row_count)

        End Function

        ''' <summary>
        ''' Requests only the structure of the advanced asset search: structure_only is 1 and
        ''' count_only is 0.
        ''' </summary>
        Function getAdvancedAssetSearchTemplate() As Data.DataSet

            Dim row_count As String = ""
            Dim param_names() As String = {"sConnectToken", "structure_only", "count_only"}
            ' The integers 1 and 0 are implicitly converted to the strings "1" and "0" in this
            ' String array.
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, 1, 0}
            Try
                Return processGetObjectRequest("getAdvancedAssetSearchTemplate", param_names, param_values, row_count)
            Catch
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Runs the advanced asset search with its own transport code instead of
        ''' processGetObjectRequest, because it must add a "data" node carrying the search template.
        ''' return_error_string acts as an opt-in: with the default "-1" the error text is dropped,
        ''' and any other value passed in is replaced by the exception message on failure.
        ''' </summary>
        Function getAssetListByAdvancedSearch(Optional belmemex_as_sect_id As String = "", Optional test_type_id As String = "", Optional gmt_event As String = "", Optional date_search_type As Integer = 0, Optional match_all As Boolean = False, Optional search_all As Boolean = True, Optional search_template_dataset As Data.DataSet = Nothing, Optional site_code As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef return_error_string As String = "-1") As Data.DataSet

            Dim param_names() As String = {"sConnectToken", "belmemex_as_sect_id", "test_type_id", "gmt_event", "datesearchtype", "match_all", "search_all", "site_code", "count_only"}
            ' date_search_type is an Integer and is converted implicitly to its string form.
            ' match_all and search_all go through the same Boolean helper as count_only.
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_sect_id, test_type_id, gmt_event, date_search_type, convertCountOnly(match_all), convertCountOnly(search_all), site_code, convertCountOnly(count_only)}

            Dim req_xml As XmlDocument = buildInterfaceReqXML("belmemex_interface", "getAssetListByAdvancedSearch", param_names, param_values)
            ' The "data" node is always added under getAssetListByAdvancedSearch_req. It is empty
            ' when no template is given, and otherwise holds the template dataset's XML.
            If search_template_dataset Is Nothing Then
                buildNode(req_xml, "getAssetListByAdvancedSearch_req", "data", "")
            Else
                buildNode(req_xml, "getAssetListByAdvancedSearch_req", "data", search_template_dataset.GetXml)
            End If

            Dim ds As Data.DataSet
            Try
                Dim retStr As String
                If _connectToken.isWebServices Then
                    ' The SOAP path passes an empty ws_url, and the local path calls the dedicated
                    ' search method on the data service.
                    retStr = _ISOAP.runSoapInterface("getAssetListByAdvancedSearch", req_xml, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    retStr = _PDS.getAssetListByAdvancedSearch(req_xml).InnerXml
                End If

                checkForWebServicesReturnValues(retStr)

                ' Unlike processGetObjectRequest, this method adds no display times and builds no
                ' data definition.
                ds = buildReturnDataset(retStr, row_count)
            Catch ex As Exception
                ' Example: a caller passing "" receives the exception message, while a caller
                ' leaving the default "-1" receives nothing, and both get Nothing back.
                If Not return_error_string = "-1" Then
                    return_error_string = ex.Message
                End If
                Return Nothing
            End Try

            ' Translation sits outside the Try, so an exception raised while translating still
            ' propagates to the caller.
            Return MultiLang.TranslateDataset(ds)

        End Function

        ''' <summary>
        ''' Errors are reported through Debug.DisplayError with the tag "Error pdo 850", and the
        ''' method then returns Nothing.
        ''' </summary>
        Function getAgentTemplate() As Data.DataSet

            Dim ds As Data.DataSet = Nothing

            Try

                Dim row_count As String = ""

                ' The agent template comes from getAgentList with fixed arguments; row_count is
                ' local and its value is discarded.
                ds = getAgentList("", "", "", "1", True, False, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 850")
            End Try

            Return ds

        End Function

        Function getBelmeMexGroupTemplate() As Data.DataSet

            Dim ds As Data.DataSet = Nothing

            Dim param_names() As String = {"sConnectToken"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString}

            Dim row_count As String = ""

            Try
                ' Uses getList rather than processGetObjectRequest. On failure the error is shown
                ' with tag "Error pdo 868" and the result stays Nothing.
                ds = getList("getGroupTemplate", param_names, param_values, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 868")
            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Loads one asset's full dataset. It is one of the callers that forwards
        ''' data_definition_dataset, so the caller can receive the definition alongside the data.
        ''' </summary>
        Function getAssetDataSet(asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "UUID", "as_db_site", "as_db_id", "as_type_code", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, asset_UUID, as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

                ' Exceptions from the pipeline are rethrown unchanged in kind.
                Return processGetObjectRequest("getAssetDataSet", param_names, param_values, row_count, data_definition_dataset)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Get Dataset for Asset Copy
        ''' </summary>
        Function getAssetCopyDataset(asset_org_site As String, asset_UUID As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Dim param_names() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
            ' The asset_org_site slot is filled with an empty string; only asset_UUID and
            ' count_only come from the caller.
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}

            Try
                Return processGetObjectRequest("getAssetCopyDataset", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' pending_only and count_only are both sent in the same Boolean string form;
        ''' gmt_last_updated is passed through as given, with "" by default.
        ''' </summary>
        Function getRawAssetDataSet(asset_org_site As String, asset_UUID As String, Optional gmt_last_updated As String = "", Optional pending_only As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "gmt_last_updated", "pending_only", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, gmt_last_updated, convertCountOnly(pending_only), convertCountOnly(count_only)}

                Return processGetObjectRequest("getRawAssetDataSet", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Get Dataset for a Raw Segment without all of the unnecesary stuff
        ''' </summary>
        Function getRawSegmentDataSet(segment_uuid As String, Optional gmt_last_updated As String = "", Optional pending_only As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "segment_uuid", "gmt_last_updated", "pending_only", "count_only"}
                ' Same parameter pattern as getRawAssetDataSet, keyed by segment_uuid, with no
                ' site value.
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, gmt_last_updated, convertCountOnly(pending_only), convertCountOnly(count_only)}

                Return processGetObjectRequest("getRawSegmentDataSet", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Get Parent List for BelmeMex
        ''' </summary>
        Public Function getBelmeMexAssetParentsList(asset_org_site As String, asset_UUID As String, Optional count_only As Boolean = False, Optional row_count As String = "", Optional current_segment_only As Boolean = False) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "asset_org_site", "asset_UUID_list", "count_only", "current_segment_only"}
                ' The UUID is sent under the name asset_UUID_list. current_segment_only is
                ' converted with the same Boolean helper as count_only.
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only), convertCountOnly(current_segment_only)}

                Dim ds As data.DataSet = getList("getBelmeMexAssetParentsList", param_names, param_values, row_count, Nothing, "")
                ' AcceptChanges marks every loaded row as unchanged, so any later change tracking
                ' on this dataset starts from the loaded state.
                ds.AcceptChanges()
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Get Parent List for BelmeMex
        ''' </summary>
        Public Function getBelmeMexSegmentParentsList(segment_site As String, segment_uuid As String, Optional count_only As Boolean = False, Optional row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "segment_site", "segment_uuid", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_site, segment_uuid, convertCountOnly(count_only)}

                ' Built through getList like the asset parents list; both site and UUID are sent
                ' as the caller gives them.
                Dim ds As data.DataSet = getList("getBelmeMexSegmentParentsList", param_names, param_values, row_count, Nothing, "")
                ' As with the asset parents list, the rows are accepted so they start out
                ' unchanged.
                ds.AcceptChanges()
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getAssetTemplateDataSet(as_db_site As String, as_db_id As String, as_type_code As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

                ' Template lookup by site, database id and type code; failures are rethrown.
                Return processGetObjectRequest("getAssetTemplateDataSet", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getAsset(asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Dim ds As Data.DataSet = Nothing

            Dim param_names() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "as_db_site", "as_db_id", "as_type_code", "count_only"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

            ' The empty Catch turns any failure into a Nothing result, because ds keeps its
            ' initial Nothing.
            Try
                ds = processGetObjectRequest("getAsset", param_names, param_values, row_count)
            Catch
            End Try

            Return ds

        End Function

        Function getAssetTemplate(as_db_site As String, as_db_id As String, as_type_code As String, belmemex_g_aa_id As String, Optional asset_org_site As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "belmemex_g_aa_id", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, belmemex_g_aa_id, convertCountOnly(count_only)}

                ' belmemex_g_aa_id is sent, while asset_org_site is accepted but not placed in the
                ' request. The data definition is forwarded when supplied.
                Dim ds As Data.DataSet = processGetObjectRequest("getAssetTemplate", param_names, param_values, row_count, data_definition_dataset)
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Same request shape as getAssetTemplate but for the model template, and here
        ''' belmemex_g_aa_id is optional with "" as default.
        ''' </summary>
        Function getModelTemplate(as_db_site As String, as_db_id As String, as_type_code As String, Optional belmemex_g_aa_id As String = "", Optional asset_org_site As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "belmemex_g_aa_id", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, belmemex_g_aa_id, convertCountOnly(count_only)}

                Dim ds As Data.DataSet = processGetObjectRequest("getModelTemplate", param_names, param_values, row_count, data_definition_dataset)
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getModelTemplateByModel(model_db_site As String, model_db_id As String, model_id As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, model_db_site, model_db_id, model_id, convertCountOnly(count_only)}

                ' Model lookup uses model site, database id and model id instead of the asset type
                ' triple.
                Dim ds As Data.DataSet = processGetObjectRequest("getModelTemplateByModel", param_names, param_values, row_count, data_definition_dataset)
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getSegmentTemplate(as_db_site As String, as_db_id As String, as_type_code As String, belmemex_g_aa_id As String, Optional asset_org_site As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "belmemex_g_aa_id", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, belmemex_g_aa_id, convertCountOnly(count_only)}

                ' Same parameters as getAssetTemplate, aimed at the segment template operation.
                Dim ds As Data.DataSet = processGetObjectRequest("getSegmentTemplate", param_names, param_values, row_count, data_definition_dataset)
                Return ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getAssetTemplateByAsset(asset_UUID As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "asset_UUID", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, asset_UUID, convertCountOnly(count_only)}

                ' Only the asset UUID and count flag are sent; the back end resolves the template
                ' from the asset.
                Return processGetObjectRequest("getAssetTemplateByAsset", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getAssetTemplateByAsType(as_type_code As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "as_type_code", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_type_code, convertCountOnly(count_only)}

                ' The template is resolved from the type code alone.
                Return processGetObjectRequest("getAssetTemplateByAsType", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getAssetTemplateByModel(model_id As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Try
                Dim param_names() As String = {"sConnectToken", "model_id", "count_only"}
                Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, model_id, convertCountOnly(count_only)}

                ' The template is resolved from the model id alone.
                Return processGetObjectRequest("getAssetTemplateByModel", param_names, param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Function getMsgTemplate(msg_class_id As String, msg_type_id As String, Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Dim ds As New Data.DataSet

            Dim param_names() As String = {"sConnectToken", "msg_class_id", "msg_type_id"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, msg_class_id, msg_type_id}

            Dim row_count As String = ""

            Try
                ' row_count is local here, so the count is discarded. Any failure replaces the
                ' initial empty DataSet with Nothing.
                ds = processGetObjectRequest("getMsgTemplate", param_names, param_values, row_count, data_definition_dataset)
            Catch
                ds = Nothing
            End Try

            Return ds

        End Function


        Function getChannelDatasetByChannel(channel_uuid As String, Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Dim ds As New Data.DataSet

            Dim param_names() As String = {"sConnectToken", "channel_uuid"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, channel_uuid}

            Dim row_count As String = ""

            Try
                ' Failure yields Nothing rather than an empty dataset, so callers must test for
                ' Nothing.
                ds = processGetObjectRequest("getChannelDatasetByChannel", param_names, param_values, row_count, data_definition_dataset)
            Catch
                ds = Nothing
            End Try

            Return ds

        End Function

        Function getChannelMsgTemplate(Optional ByRef data_definition_dataset As Data.DataSet = Nothing) As Data.DataSet

            Dim ds As New Data.DataSet

            Dim param_names() As String = {"sConnectToken"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString}

            Dim row_count As String = ""

            Try
                ' Sends only the connection string; a failure yields Nothing, as with the other
                ' channel and message getters.
                ds = processGetObjectRequest("getChannelMsgTemplate", param_names, param_values, row_count, data_definition_dataset)
            Catch
                ds = Nothing
            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Returns True only when insertIntoDB reports success. The site list for site_code
        ''' supplies the enterprise id for the insert.
        ''' </summary>
        Function createAssetMsg(ByRef asset_message_dataset As Data.DataSet, Optional ByRef return_dataset As Data.DataSet = Nothing, Optional site_code As String = "") As Boolean

            ' DataSet is a reference type, so msgTmp_ds and asset_message_dataset are the same
            ' object, and the encoding below changes the dataset that gets inserted.
            Dim msgTmp_ds As Data.DataSet = asset_message_dataset

            Dim retBool As Boolean = False

            Try
                ' The insert runs only when the q_belmemex_msg_tmp table is valid. An invalid
                ' table, an empty site list or any exception all produce False.
                If General.isValidDatatable(msgTmp_ds, "q_belmemex_msg_tmp") Then
                    ' data_value in q_belmemex_msg_tmp is encoded in place before insertion, so
                    ' the caller's dataset is changed as well.
                    unicodeEncodeDataColumn(asset_message_dataset, "data_value", "q_belmemex_msg_tmp")

                    Dim sites_ds As New data.DataSet
                    ' Only the first row of the first table is used. A missing table raises an
                    ' exception, which the empty Catch turns into False.
                    sites_ds = getSitesList(site_code, False, False, "")
                    If sites_ds.Tables(0).Rows.Count > 0 Then
                        With sites_ds.Tables(0).Rows(0)
                            ' The last-but-one identifier passed to insertIntoDB depends on
                            ' HasLocalDB: the licensing serial number with a local database,
                            ' otherwise a prefix of the site id.
                            If HasLocalDB() Then
                                retBool = insertIntoDB("createAssetMsg", msgTmp_ds, return_dataset, CType(.Item("enterprise_id"), String), _licensing.SerialNumber, True, 1, site_code)
                            Else
                                ' Left takes at most five characters, so a site_id of "SITE123"
                                ' gives "SITE1", and a shorter id is passed whole.
                                retBool = insertIntoDB("createAssetMsg", msgTmp_ds, return_dataset, CType(.Item("enterprise_id"), String), Left(CType(.Item("site_id"), String), 5), True, 1, site_code)
                            End If
                        End With
                    End If
                End If
            Catch
            End Try

            ' retBool stays False on every path that skips the insert or throws.
            Return retBool

        End Function

        Function getMsgTypeList(Optional msg_class_id As String = "", Optional msg_type_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As Data.DataSet

            Dim param_names() As String = {"sConnectToken", "msg_class_id", "msg_type_id", "count_only"}
            Dim param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, msg_class_id, msg_type_id, convertCountOnly(count_only)}

            Try
                ' Uses getList; msg_class_id and msg_type_id default to "", and any failure
                ' returns Nothing.
                Return getList("getMsgTypeList", param_names, param_values, row_count, Nothing, "")
            Catch
                Return Nothing
            End Try

        End Function


    End Class
End Namespace
