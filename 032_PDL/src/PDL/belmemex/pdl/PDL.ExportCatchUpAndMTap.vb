' Wraps named server requests for test-event export, asset catch-up runs, MTap assignment and
' asset lookups, returning DataSets or success flags. Read methods build two parallel arrays of
' parameter names and values, led by the SQL authentication connection string from _connectToken,
' and hand them to getList or processGetObjectRequest. Write methods turn the same kind of arrays
' into a request XmlDocument with buildInterfaceReqXML. They send it through _ISOAP when
' _connectToken.isWebServices is set and to _PDS otherwise, then run
' checkForWebServicesReturnValues and checkReturnStatus on the returned XML. Any exception in a
' write method becomes a False result.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region " Constructor and Destructor "
#End Region

#Region "clsIDAL Function Calls"


    ''' <summary>
    ''' Returns the DataSet that getList builds for the
    ''' getBelmeMexTestEventNumDataExportTableByAsset request, passing the optional event-time
    ''' bounds through unchanged, so empty strings go to the server as empty values. row_count is
    ''' handed to getList as given. meas_loc_type_code is only read here, even though it is declared
    ''' ByRef.
    ''' </summary>
    Public Function getBelmeMexTestEventNumDataExportTableByAsset( _
               ByVal asset_org_site As String, _
               ByVal asset_UUID As String, _
                ByVal meas_loc_db_site As String, _
             ByVal meas_loc_db_id As String, _
             ByRef meas_loc_type_code As String, _
        Optional ByVal min_gmt_event As String = "", _
        Optional ByVal max_gmt_event As String = "", _
        Optional ByVal count_only As Boolean = False, _
        Optional ByRef row_count As String = "") As DataSet
        Try

            ' Names and values are matched by index, so a parameter added to one array must be
            ' inserted at the same position in the other. Booleans go through convertCountOnly to
            ' become strings.
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "ml_db_site", "ml_db_id", "ml_type_code", "min_gmt_event", "max_gmt_event", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, meas_loc_db_site, meas_loc_db_id, meas_loc_type_code, min_gmt_event, max_gmt_event, convertCountOnly(count_only)}

            Return getList("getBelmeMexTestEventNumDataExportTableByAsset", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a probe DataSet from the latest numeric event data. One getList call fetches rows
    ''' whose data_value column holds a probe key. Each key is expanded with getTestProbeDataset,
    ''' and the results are merged into a single DataSet.
    ''' </summary>
    Public Function getExportTestEventProbes( _
                ByVal asset_org_site As String, _
                ByVal asset_UUID As String, _
                ByVal meas_loc_db_site As String, _
             ByVal meas_loc_db_id As String, _
              ByRef meas_loc_type_code As String, _
        Optional ByVal min_gmt_event As String = "", _
        Optional ByVal max_gmt_event As String = "", _
        Optional ByVal count_only As Boolean = False, _
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDS As New DataSet
        Dim lastdataDS As New DataSet
        Dim newProbeDS As DataSet
        Try


            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "ml_db_site", "ml_db_id", "ml_type_code", "min_gmt_event", "max_gmt_event", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, meas_loc_db_site, meas_loc_db_id, meas_loc_type_code, min_gmt_event, max_gmt_event, convertCountOnly(count_only)}

            ' Uses the same parameter set as the export-table method but sends the
            ' getExportTestEventNumData request instead.
            lastdataDS = getList("getExportTestEventNumData", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")

            ' Tables(0) is read directly, so a result with no tables raises an exception, which
            ' the Catch block rethrows.
            If lastdataDS.Tables(0).Rows.Count > 0 Then
                For Each lastDataVRow As DataRow In lastdataDS.Tables(0).Rows
                    ' CStr on a DBNull data_value throws InvalidCastException, so every returned
                    ' row must carry a value.
                    Dim lastEventData As String = CStr(lastDataVRow("data_value"))

                    newProbeDS = getTestProbeDataset(lastEventData, False, "")
                    ' Each row's probe set is accumulated into returnDS. For example, three rows
                    ' lead to three getTestProbeDataset calls merged one after another into the
                    ' same DataSet.
                    Global.belmemex.util.General.myMerge(returnDS, newProbeDS, False)
                Next
            Else
                ' With no rows, the empty returnDS is replaced by whatever getTestProbeDataset
                ' returns for the key "-1", so the caller still receives that method's DataSet
                ' rather than an empty one.
                returnDS = getTestProbeDataset("-1", False, "")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return returnDS
    End Function

    ''' <summary>
    ''' Sends the whole UUID list as one string value, so the server determines how it is split.
    ''' Exceptions are rethrown, so returnDS is only returned after getList succeeds.
    ''' </summary>
    Public Function getMeasEvent(ByVal meas_loc_UUID_list As String, _
Optional ByVal count_only As Boolean = False, _
Optional ByRef row_count As String = "") As DataSet

        Dim returnDS As New DataSet

        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "meas_loc_UUID_list", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, meas_loc_UUID_list, convertCountOnly(count_only)}

            returnDS = getList("getMeasEvent", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
        Return returnDS


    End Function

    ''' <summary>
    ''' Fetches numeric measurement-event data for one asset at one event time, optionally narrowed
    ''' by a list of measurement-location type ids sent as a single string.
    ''' </summary>
    Public Function getAssetMeasEventNumData(ByVal asset_uuid As String, _
                                     ByVal gmt_event As String, _
                                     Optional belmemex_mloc_type_id_list As String = "", _
                                     Optional ByVal count_only As Boolean = False, _
                                     Optional ByRef row_count As String = "") As DataSet

        Dim returnDS As New DataSet
        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_uuid", "gmt_event", "belmemex_mloc_type_id_list", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, asset_uuid, gmt_event, belmemex_mloc_type_id_list, convertCountOnly(count_only)}

            returnDS = getList("getAssetMeasEventNumData", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
        Return returnDS


    End Function
    ''' <summary>
    ''' Returns the asset's measurement locations. An empty meas_loc_UUID_list is sent as an empty
    ''' string, leaving any narrowing to the server.
    ''' </summary>
    Public Function getAssetMeasLocation(ByVal asset_uuid As String, _
                                     Optional ByVal meas_loc_UUID_list As String = "", _
                                     Optional ByVal count_only As Boolean = False, _
                                     Optional ByRef row_count As String = "") As DataSet

        Dim returnDS As New DataSet
        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_UUID", "meas_loc_UUID_list", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, asset_uuid, meas_loc_UUID_list, convertCountOnly(count_only)}

            returnDS = getList("getAssetMeasLocation", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
        Return returnDS

    End Function

    ''' <summary>
    ''' Unlike the other readers, this one goes through processGetObjectRequest. It then
    ''' post-processes two named tables in the returned DataSet before handing it back.
    ''' </summary>
    Public Function getTestExportDataSet( _
   ByVal asset_org_site As String, _
   ByVal asset_UUID As String, _
   ByVal belmemex_as_sect_id As String, _
   ByVal test_type_id As String, _
   ByVal gmt_event As String, _
   Optional ByVal gmt_last_updated As String = "", _
   Optional ByVal pending_only As Boolean = False, _
   Optional ByVal count_only As Boolean = False, _
   Optional ByRef row_count As String = "", _
   Optional convert_raw_data As Boolean = False) As DataSet

        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "gmt_last_updated", "pending_only", "count_only"}
        ' The single gmt_event fills both the min_gmt_event and max_gmt_event slots, so the
        ' request covers exactly that one event time. pending_only is sent with CStr, giving
        ' "True" or "False", while count_only goes through convertCountOnly.
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, belmemex_as_sect_id, test_type_id, gmt_event, gmt_event, gmt_last_updated, CStr(pending_only), convertCountOnly(count_only)}

        Try

            Dim retDS As DataSet = processGetObjectRequest("getTestExportDataSet", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")


            Dim table As DataTable

            ' Raw data is converted only when the caller asks for it. Tables(name) yields Nothing
            ' when the table is absent, so the conversion is also gated on isValidDatatable.
            If convert_raw_data Then
                table = retDS.Tables("belmemex_sp_raw_data")


                If Global.belmemex.util.General.isValidDatatable(table) Then
                    ' Converts the Base64 text in the raw_data column of belmemex_sp_raw_data
                    ' inside retDS itself, so the returned DataSet carries the converted column.
                    ConvertBase64StringToArray(retDS, "belmemex_sp_raw_data", "raw_data")
                End If

            End If

            'decode string
            table = retDS.Tables("belmemex_test_event_channel_test_setup")

            ' This decoding does not depend on convert_raw_data. It runs whenever the setup table
            ' passes isValidDatatable and rewrites the data_value column in place.
            If Global.belmemex.util.General.isValidDatatable(table) Then unicodeDecodeDataColumn(retDS, "data_value", "belmemex_test_event_channel_test_setup")

            Return retDS

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Requests a catch-up run for one asset, sending both version numbers as text through CStr.
    ''' Returns True only when the transport call and both result checks finish without an
    ''' exception. Any failure, including a failure to build the request, yields False, and the
    ''' exception is discarded.
    ''' </summary>
    Public Function runAssetByAssetCatchUp(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal special_case_dataset As DataSet, ByVal import_version As Integer, ByVal intended_version As Integer) As Boolean
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "importVersion", "intendedVersion"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, CStr(import_version), CStr(intended_version)}
        Dim STORED_PROCEDURE_NAME As String = "runAssetByAssetCatchUp"
        Dim reqXMLDoc As XmlDocument
        Dim resultXMLDoc As String = ""

        Try
            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)
            ' The request always gets a data node under the element named after the request plus
            ' "_req". It holds the special-case DataSet serialised with GetXml, or an empty string
            ' when no DataSet is given.
            If special_case_dataset Is Nothing Then
                buildNode(reqXMLDoc, STORED_PROCEDURE_NAME & "_req", "data", "")
            Else
                buildNode(reqXMLDoc, STORED_PROCEDURE_NAME & "_req", "data", special_case_dataset.GetXml())
            End If

            ' The SOAP route names the operation by string and passes the connection string
            ' separately. The direct route calls the matching _PDS method with the same
            ' XmlDocument.
            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface("runAssetByAssetCatchUp", reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.runAssetByAssetCatchUp(reqXMLDoc).InnerXml
            End If

            ' Both checks run on the returned XML, web-service values first and then the status.
            ' Either check can end the method through the Catch block, so True is reached only
            ' when both pass.
            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same request, route and check sequence as runAssetByAssetCatchUp, but with no version
    ''' numbers and no data node.
    ''' </summary>
    Public Function runImportAssetCatchUp(ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID}
        Dim STORED_PROCEDURE_NAME As String = "runImportAssetCatchUp"
        Dim reqXMLDoc As XmlDocument
        Dim resultXMLDoc As String = ""

        Try
            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)

            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface("runImportAssetCatchUp", reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.runImportAssetCatchUp(reqXMLDoc).InnerXml
            End If

            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing instead of throwing when the lookup fails, so callers must test for Nothing.
    ''' No row count is requested because an empty string is passed in that slot.
    ''' </summary>
    Public Function getAssetListByMTapID(ByVal mtap_id As String) As DataSet
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "mtap_id"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, mtap_id}
        Dim ds As DataSet = Nothing
        Try
            ds = getList("getAssetListByMTapID", PARAMETER_NAMES, PARAMETER_VALUES, "", Nothing, "")
        Catch ex As Exception
            ds = Nothing
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Assigns an MTap id to an asset and appends the agent's org site and id from this object.
    ''' create_message is converted with convertCountOnly, the same helper used for count flags.
    ''' update_success stays False unless both result checks pass.
    ''' </summary>
    Public Function setAssetMTapID(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal mtap_id As String, Optional mtap_last_updated As String = "", Optional create_message As Boolean = False) As Boolean

        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "mtap_id", "mtap_last_updated", "create_message", "org_agent_site", "org_agent_uuid"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, mtap_id, mtap_last_updated, convertCountOnly(create_message), Me.AgentOrgSite, Me.AgentId}
        Dim reqXMLDoc As XmlDocument, resultXMLDoc As String = ""
        Dim STORED_PROCEDURE_NAME As String = "setAssetMTapID"
        Dim update_success As Boolean = False

        Try

            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)

            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface("setAssetMTapID", reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.setAssetMTapID(reqXMLDoc).InnerXml
            End If
            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            update_success = True
        Catch ex As Exception
            update_success = False
        End Try
        Return update_success
    End Function
    ''' <summary>
    ''' Clears MTap assignments for a given MTap id by sending "-1" in both asset slots.
    ''' ReSetAssetMTapIDByAsset uses the same request name and parameter names and instead sends
    ''' "-1" as the mtap_id, so only the slot holding "-1" separates the two.
    ''' </summary>
    Public Function ReSetAssetMTapIDByMTapID(ByVal mtap_id As String, Optional create_message As Boolean = False) As Boolean
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "mtap_id", "create_message", "org_agent_site", "org_agent_uuid"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "-1", "-1", mtap_id, convertCountOnly(create_message), Me.AgentOrgSite, Me.AgentId}
        Dim reqXMLDoc As XmlDocument, resultXMLDoc As String = ""
        Dim STORED_PROCEDURE_NAME As String = "ReSetAssetMTapID"
        Dim update_success As Boolean = False

        Try

            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)


            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface("ResetAssetMTapID", reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.ResetAssetMTapID(reqXMLDoc).InnerXml
            End If

            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            update_success = True
        Catch ex As Exception
            update_success = False
        End Try
        Return update_success
    End Function


    ''' <summary>
    ''' Mirror of ReSetAssetMTapIDByMTapID. Here the asset UUID is real and mtap_id is "-1". The
    ''' route, checks and False-on-exception result are identical.
    ''' </summary>
    Public Function ReSetAssetMTapIDByAsset(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional create_message As Boolean = False) As Boolean
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "mtap_id", "create_message", "org_agent_site", "org_agent_uuid"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, "-1", convertCountOnly(create_message), Me.AgentOrgSite, Me.AgentId}
        Dim reqXMLDoc As XmlDocument, resultXMLDoc As String = ""
        Dim STORED_PROCEDURE_NAME As String = "ReSetAssetMTapID"
        Dim update_success As Boolean = False

        Try

            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)

            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface("ResetAssetMTapID", reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.ResetAssetMTapID(reqXMLDoc).InnerXml
            End If

            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            update_success = True
        Catch ex As Exception
            update_success = False
        End Try
        Return update_success
    End Function
    ''' <summary>
    ''' Returns the last-updated test events for one asset. Errors from getList are rethrown to the
    ''' caller instead of being turned into Nothing.
    ''' </summary>
    Public Function getLastUpdatedTestEventsByAsset(ByVal asset_org_site As String, _
ByVal asset_UUID As String, _
Optional ByVal count_only As Boolean = False, _
Optional ByRef row_count As String = "") As DataSet

        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}

            Return getList("getLastUpdatedTestEventsByAsset", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Packs four semicolon-separated lists into one filter string and returns Nothing when their
    ''' entry counts disagree. For example, types "1;2", sections "A;B", min "t1;t2" and max "u1;u2"
    ''' give "1+A+t1+u1;2+B+t2+u2". With an empty max list, the result is "1+A+t1;2+B+t2".
    ''' </summary>
    Public Function getTestEventsByAssetForWSDataSync(ByVal asset_org_site As String, _
    ByVal asset_UUID As String, _
        ByVal minimum_gmt_event As String, _
    ByVal maximum_gmt_event As String, _
    ByVal belmemex_as_sect_id_list As String, _
    ByVal test_type_id_list As String, _
    ByVal min_gmt_event_list As String, _
    ByVal max_gmt_event_list As String, _
    Optional ByVal baseline_only As Boolean = False, _
    Optional ByVal get_test_event_raw_data As Boolean = False, _
    Optional ByVal pending_only As Boolean = False, _
      Optional ByVal count_only As Boolean = False, _
      Optional ByRef row_count As String = "", _
      Optional ws_url As String = "") As DataSet

        Dim filter_list As String = ""
        Try

            ' Split on an empty string yields one empty entry, so an empty list counts as length 1
            ' in the length check below.
            Dim test_type_indv As String() = test_type_id_list.Split(";"c)
            Dim belmemex_as_sect_id_indv As String() = belmemex_as_sect_id_list.Split(";"c)
            Dim min_gmt_event_indv As String() = min_gmt_event_list.Split(";"c)
            Dim max_gmt_event_indv() As String
            Dim i As Integer

            ' An empty max list becomes Nothing. This leaves out the fourth "+" field in each
            ' filter entry and skips the max-length part of the check.
            If max_gmt_event_list = "" Then
                max_gmt_event_list = Nothing
                max_gmt_event_indv = Nothing
            Else
                max_gmt_event_indv = max_gmt_event_list.Split(";"c)
            End If

            ' The type, section and min lists must have equal lengths. The max list only has to be
            ' at least as long as the section list, so extra max entries are ignored.
            If test_type_indv.Length <> belmemex_as_sect_id_indv.Length Or test_type_indv.Length <> min_gmt_event_indv.Length Or belmemex_as_sect_id_indv.Length <> min_gmt_event_indv.Length OrElse (max_gmt_event_indv IsNot Nothing AndAlso max_gmt_event_indv.Length < belmemex_as_sect_id_indv.Length) Then
                Return Nothing
            Else
                ' If either the type list or the section list is empty, the filter stays "". For
                ' example, types "", sections "X" and min "t" pass the length check with one entry
                ' each, yet send no filter.
                If test_type_id_list <> "" And belmemex_as_sect_id_list <> "" Then
                    For i = 0 To belmemex_as_sect_id_indv.Length - 1 Step 1
                        filter_list += test_type_indv(i) + "+" + belmemex_as_sect_id_indv(i) + "+" + min_gmt_event_indv(i)
                        If max_gmt_event_list IsNot Nothing Then
                            filter_list += "+" + max_gmt_event_indv(i)
                        End If
                        ' A semicolon goes between entries but not after the last one.
                        If i < belmemex_as_sect_id_indv.Length - 1 Then
                            filter_list += ";"
                        End If
                    Next
                End If
            End If

            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "filter_list", "baseline_only", "get_test_event_raw_data", "pending_only", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, filter_list, convertCountOnly(baseline_only), convertCountOnly(get_test_event_raw_data), convertCountOnly(pending_only), convertCountOnly(count_only)}

            ' ws_url is forwarded to getList, which is where the caller's service address is
            ' supplied.
            Return getList("getTestEventsByAssetForWSDataSync", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, ws_url)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Sends only the asset UUID, the event-time bounds and the count flag. This request has no
    ''' asset_org_site entry in either array.
    ''' </summary>
    Public Function getTestEventsByAssetForDataSync(ByVal asset_org_site As String, _
    ByVal asset_UUID As String, _
    ByVal MIN_GMT_EVENT As String, _
    ByVal MAX_GMT_EVENT As String, _
      Optional ByVal count_only As Boolean = False, _
      Optional ByRef row_count As String = "", _
      Optional ws_url As String = "") As DataSet

        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_UUID", "MIN_GMT_EVENT", "MAX_GMT_EVENT", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, asset_UUID, MIN_GMT_EVENT, MAX_GMT_EVENT, convertCountOnly(count_only)}

            Return getList("getTestEventsByAssetForDataSync", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, ws_url)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' row_count is ByVal here, so any count getList produces is not returned to the caller.
    ''' </summary>
    Public Function getBelmeMexAssetParentsByAssetList(ByVal segment_site_List As String, ByVal asset_UUID_list As String, Optional ByVal count_only As Boolean = False, Optional ByVal row_count As String = "") As DataSet

        Try
            Dim PARAMETER_NAMES() As String = {"sConnectToken", "segment_site_List", "asset_UUID_list", "count_only"}
            Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_site_List, asset_UUID_list, convertCountOnly(count_only)}

            Dim resultDS As DataSet = getList("getBelmeMexAssetParentsByAssetList", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
            ' AcceptChanges marks every row as Unchanged, so a later GetChanges on this DataSet
            ' reports only edits made after it was returned.
            resultDS.AcceptChanges()
            Return resultDS
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' An empty Catch block means a failed request returns Nothing with no error raised.
    ''' </summary>
    Public Function getSegmentBySegmentType(ByVal segment_site As String, ByVal sg_type_code As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim returnDS As DataSet = Nothing
        Dim PARAMETER_NAMES() As String = {"sConnectToken", "segment_site", "sg_type_code", "count_only"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_site, sg_type_code, convertCountOnly(count_only)}
        Try
            returnDS = getList("getSegmentBySegmentType", PARAMETER_NAMES, PARAMETER_VALUES, row_count, Nothing, "")
        Catch ex As Exception

        End Try
        Return returnDS
    End Function
    ''' <summary>
    ''' The request carries only the connection string. STORED_PROCEDURE_NAME also serves as the
    ''' SOAP operation name, so renaming it changes both routes.
    ''' </summary>
    Public Function updateNonCustomerSiteToInactive() As Boolean
        Dim PARAMETER_NAMES() As String = {"sConnectToken"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim reqXMLDoc As XmlDocument, resultXMLDoc As String = ""
        Dim STORED_PROCEDURE_NAME As String = "updateNonCustomerSiteToInactive"
        Dim update_success As Boolean = False

        Try

            reqXMLDoc = buildInterfaceReqXML("belmemex_interface", STORED_PROCEDURE_NAME, PARAMETER_NAMES, PARAMETER_VALUES)

            If _connectToken.isWebServices Then
                resultXMLDoc = _ISOAP.runSoapInterface(STORED_PROCEDURE_NAME, reqXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                resultXMLDoc = _PDS.updateNonCustomerSiteToInactive(reqXMLDoc).InnerXml
            End If
            checkForWebServicesReturnValues(resultXMLDoc)
            checkReturnStatus(resultXMLDoc)
            update_success = True
        Catch ex As Exception
            update_success = False
        End Try
        Return update_success
    End Function

    ''' <summary>
    ''' Sends the same getAssetNumData request as the method below, but identifies the asset with
    ''' eam_uuid instead of asset_org_site and asset_UUID. The new DataSet is replaced by getList's
    ''' result, or by Nothing on failure.
    ''' </summary>
    Public Function getAssetNumDataViaEAM(ByVal eam_uuid As String, Optional ByVal an_type_code_list As String = "") As DataSet

        Dim PARAMETER_NAMES() As String = {"sConnectToken", "eam_uuid", "an_type_code_list"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, eam_uuid, an_type_code_list}
        Dim returnDS As New DataSet

        Try
            returnDS = getList("getAssetNumData", PARAMETER_NAMES, PARAMETER_VALUES, "", Nothing, "")
        Catch ex As Exception
            returnDS = Nothing
        End Try

        Return returnDS

    End Function

    ''' <summary>
    ''' Returns Nothing when the request fails. An empty an_type_code_list is sent as an empty
    ''' string, leaving any narrowing by type to the server.
    ''' </summary>
    Public Function getAssetNumData(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal an_type_code_list As String = "") As DataSet

        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "an_type_code_list"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, an_type_code_list}
        Dim returnDS As New DataSet

        Try
            returnDS = getList("getAssetNumData", PARAMETER_NAMES, PARAMETER_VALUES, "", Nothing, "")
        Catch ex As Exception
            returnDS = Nothing
        End Try

        Return returnDS

    End Function

    ''' <summary>
    ''' Same pattern as getAssetNumData, but for the character data request with a single type code.
    ''' Failure yields Nothing.
    ''' </summary>
    Public Function getAssetChrData(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal ac_type_code As String = "") As DataSet

        Dim PARAMETER_NAMES() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "ac_type_code"}
        Dim PARAMETER_VALUES() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, ac_type_code}
        Dim returnDS As New DataSet

        Try
            returnDS = getList("getAssetChrData", PARAMETER_NAMES, PARAMETER_VALUES, "", Nothing, "")
        Catch ex As Exception
            returnDS = Nothing
        End Try

        Return returnDS

    End Function

#End Region

End Class
End Namespace
