' Provides the PDL create and remove operations for schedule configurations, schedules, audits,
' agents, assets, segments and the link records between them. Create methods rename the caller's
' dataset to an insert operation name, ASCII-encode free-text schedule columns where needed, and
' hand the dataset to insertIntoDB, turning any exception into False. Most remove methods either
' forward a caller's dataset or build a small one from key values, then send it through
' removeFromDB or its siblings. Those siblings wrap the dataset XML in an interface request and
' send it over SOAP or straight to _PDS, depending on _connectToken.isWebServices. Move and
' reorder methods instead pass parallel name and value arrays to processGetObjectRequest, and
' error handling varies: some methods return False, some rethrow, some report through
' DisplayError.
Imports System.Xml
Imports System.IO.File
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq
Imports belmemex
Imports belmemex.io
Imports belmemex.util.pdl_interface_builder
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable
#Region "Public Methods"

#Region " Create "

    ''' <summary>
    ''' Sets DataSetName on the caller's own DataSet object, so the caller sees the new name
    ''' afterward. The result is whatever insertIntoDB returns. Any exception, including one from a
    ''' Nothing dataset, gives False instead of propagating. The other create methods below follow
    ''' this same pattern.
    ''' </summary>
    Public Function createAsScheduleConfig(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createAsScheduleConfig = False
        Try
            incoming_dataset.DataSetName = "insert_as_schedule_config"
            ' The operation name passed here matches the method name. The remaining arguments (two
            ' empty strings, True, 1 and selected_site) go to insertIntoDB unchanged.
            createAsScheduleConfig = insertIntoDB("createAsScheduleConfig", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createAsScheduleConfig = False
        End Try

    End Function

    Public Function createAsScheduleConfigItems(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createAsScheduleConfigItems = False
        ' ds_to_encode is a second reference to the same DataSet object, not a copy, so the
        ' encoding below changes the caller's data in place.
        Dim ds_to_encode As DataSet = incoming_dataset
        Try
            incoming_dataset.DataSetName = "insert_as_schedule_config_items"
            ' Encoding has to happen before insertIntoDB so the stored schedule_detail values are
            ' the encoded ones. If encoding throws, no insert is attempted and the method returns
            ' False.
            asciiEncodeDataColumn(ds_to_encode, "schedule_detail", "as_schedule_config_items")
            createAsScheduleConfigItems = insertIntoDB("createAsScheduleConfigItems", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createAsScheduleConfigItems = False
        End Try

    End Function

    ''' <summary>
    ''' Same flow as createAsScheduleConfig with no encoding step; only the dataset name and
    ''' operation name differ.
    ''' </summary>
    Public Function createAsOnAsScheduleConfig(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createAsOnAsScheduleConfig = False
        Try
            incoming_dataset.DataSetName = "insert_as_on_as_schedule_config"
            createAsOnAsScheduleConfig = insertIntoDB("createAsOnAsScheduleConfig", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createAsOnAsScheduleConfig = False
        End Try

    End Function

    Public Function createAsSchedule(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        ' As in createAsScheduleConfigItems, this alias shares the caller's dataset, so the
        ' caller's schedule_detail values end up encoded.
        Dim ds_to_encode As DataSet = incoming_dataset
        createAsSchedule = False
        Try
            incoming_dataset.DataSetName = "insert_as_schedule"
            ' Runs before the insert so the as_schedule rows reach insertIntoDB with
            ' schedule_detail already encoded.
            asciiEncodeDataColumn(ds_to_encode, "schedule_detail", "as_schedule")
            createAsSchedule = insertIntoDB("createAsSchedule", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createAsSchedule = False
        End Try

    End Function

    Public Function createSiteSchedule(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        ' The alias again points at the caller's dataset; the encoding changes the caller's copy
        ' of the site schedule rows.
        Dim ds_to_encode As DataSet = incoming_dataset
        createSiteSchedule = False
        Try
            incoming_dataset.DataSetName = "insert_site_schedule"
            ' This method encodes data_value rather than schedule_detail, under the site_schedule
            ' name.
            asciiEncodeDataColumn(ds_to_encode, "data_value", "site_schedule")
            createSiteSchedule = insertIntoDB("createSiteSchedule", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createSiteSchedule = False
        End Try

    End Function

    ''' <summary>
    ''' Audit rows are inserted as given, with no encoding step.
    ''' </summary>
    Public Function createAsScheduleAudit(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createAsScheduleAudit = False
        Try
            incoming_dataset.DataSetName = "insert_as_schedule_audit"
            createAsScheduleAudit = insertIntoDB("createAsScheduleAudit", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createAsScheduleAudit = False
        End Try

    End Function

    ''' <summary>
    ''' Inserts link rows between schedule config items and an asset schedule config; no encoding
    ''' step.
    ''' </summary>
    Public Function createSchedConfigItemsOnAsSchedConfig(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createSchedConfigItemsOnAsSchedConfig = False
        Try
            incoming_dataset.DataSetName = "insert_as_sched_config_items_on_as_sched_config"
            createSchedConfigItemsOnAsSchedConfig = insertIntoDB("createSchedConfigItemsOnAsSchedConfig", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createSchedConfigItemsOnAsSchedConfig = False
        End Try

    End Function

    ''' <summary>
    ''' The segment-side counterpart of createSchedConfigItemsOnAsSchedConfig; only the dataset and
    ''' operation names differ.
    ''' </summary>
    Public Function createSchedConfigItemsOnSgSchedConfig(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean

        createSchedConfigItemsOnSgSchedConfig = False
        Try
            incoming_dataset.DataSetName = "insert_sg_sched_config_items_on_sg_sched_config"
            createSchedConfigItemsOnSgSchedConfig = insertIntoDB("createSchedConfigItemsOnSgSchedConfig", incoming_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            createSchedConfigItemsOnSgSchedConfig = False
        End Try

    End Function

#End Region

#Region " Remove "

    ''' <summary>
    ''' Generic removal: serialises the dataset and sends it under interface_name. Returns True only
    ''' when both return checks finish without throwing. Any exception from sending or checking
    ''' reaches the caller.
    ''' </summary>
    Public Function removeFromDB(ByVal interface_name As String, ByVal dataset_to_remove As DataSet) As Boolean

        ' An invalid dataset returns False before any request is built, so nothing is sent to the
        ' data layer.
        If isValidDataset(dataset_to_remove) = False Then Return False

        ' The two arrays are paired by index: "interface" goes with interface_name and
        ' "sConnectToken" with the connection string, so both must keep the same order and length.
        Dim interface_name_array() As String = {"interface", "sConnectToken"}
        Dim interface_value_array() As String = {interface_name, _connectToken.GetSqlAuthenticationConnectionString()}
        Dim xmlRequest As XmlDocument = buildInterfaceReqXML("belmemex_interface", interface_name, interface_name_array, interface_value_array)
        ' The node is named after the interface. For example, interface_name "removeSegment" gives
        ' a "removeSegment_req" node whose "data" child holds the dataset XML from GetXml.
        buildNode(xmlRequest, interface_name & "_req", "data", dataset_to_remove.GetXml())

        Try
            Dim return_xml As String
            ' Both branches send the same request: one as a SOAP call named "removeFromDB", the
            ' other as a direct _PDS.removeFromDB call. Only InnerXml of the reply is kept.
            If _connectToken.isWebServices Then
                return_xml = _ISOAP.runSoapInterface("removeFromDB", xmlRequest, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                return_xml = _PDS.removeFromDB(xmlRequest).InnerXml
            End If
            ' These two checks on the returned XML are what turn a failed removal into an
            ' exception; nothing else inspects the reply.
            checkForWebServicesReturnValues(return_xml)
            checkReturnStatus(return_xml)
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds one delete row per key/value pair and sends it under an interface named after
    ''' table_name itself. For example, "as_schedule" with {"as_schedule_id"} and {"42"} sends one
    ''' row (as_schedule, as_schedule_id, 42) inside an "as_schedule_req" node.
    ''' </summary>
    Public Function removeFromDBByIDs(ByVal table_name As String, ByVal keys_array() As String, ByVal values_array() As String) As Boolean

        Dim interface_name_array() As String
        Dim interface_value_array() As String
        Dim xmlRequest As XmlDocument
        Dim return_xml As String
        Dim delete_dataset As New DataSet("delete_using_keys")
        Dim delete_datatable As New DataTable("table")

        Try
            delete_datatable.Columns.Add("table_name")
            delete_datatable.Columns.Add("keys")
            delete_datatable.Columns.Add("values")
            ' values_array is indexed by the key position, so it needs at least as many entries as
            ' keys_array, or IndexOutOfRangeException is rethrown. An empty keys_array sends a
            ' table with no rows.
            For key_index As Integer = 0 To keys_array.Length - 1
                Dim delete_row As DataRow = delete_datatable.NewRow
                delete_row("table_name") = table_name
                delete_row("keys") = keys_array(key_index)
                delete_row("values") = values_array(key_index)
                delete_datatable.Rows.Add(delete_row)
            Next
            delete_dataset.Tables.Add(delete_datatable)
            delete_dataset.AcceptChanges()

            interface_name_array = {"interface", "sConnectToken"}
            ' Unlike removeFromDB, there is no isValidDataset check, and the table name is used as
            ' the interface name.
            interface_value_array = {table_name, _connectToken.GetSqlAuthenticationConnectionString()}
            xmlRequest = buildInterfaceReqXML("belmemex_interface", table_name, interface_name_array, interface_value_array)
            buildNode(xmlRequest, table_name & "_req", "data", delete_dataset.GetXml())

            If _connectToken.isWebServices Then
                return_xml = _ISOAP.runSoapInterface("removeFromDB", xmlRequest, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                return_xml = _PDS.removeFromDB(xmlRequest).InnerXml
            End If
            checkForWebServicesReturnValues(return_xml)
            checkReturnStatus(return_xml)
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Sends a single row holding a table name and filter text under the fixed interface
    ''' "delete_from_table_using_filter". Exceptions propagate to the caller.
    ''' </summary>
    Public Function removeFromDBTable(ByVal table_name As String, Optional ByVal filter_without_where As String = "") As Boolean

        Dim interface_name_array() As String
        Dim interface_value_array() As String
        Dim xmlRequest As XmlDocument
        Dim return_xml As String
        Dim interface_name As String = "delete_from_table_using_filter"
        Dim delete_dataset As New DataSet(interface_name)
        Dim delete_datatable As New DataTable("table")

        Try
            delete_datatable.Columns.Add("table_name")
            delete_datatable.Columns.Add("filter")
            Dim delete_row As DataRow = delete_datatable.NewRow
            delete_row("table_name") = table_name
            ' The filter text goes into the row as given; this method neither escapes nor checks
            ' it.
            delete_row("filter") = filter_without_where
            delete_datatable.Rows.Add(delete_row)
            delete_dataset.Tables.Add(delete_datatable)
            delete_dataset.AcceptChanges()

            interface_name_array = {"interface", "sConnectToken"}
            interface_value_array = {interface_name, _connectToken.GetSqlAuthenticationConnectionString()}
            ' The request node becomes "delete_from_table_using_filter_req", whatever table is
            ' named.
            xmlRequest = buildInterfaceReqXML("belmemex_interface", interface_name, interface_name_array, interface_value_array)
            buildNode(xmlRequest, interface_name & "_req", "data", delete_dataset.GetXml())

            If _connectToken.isWebServices Then
                return_xml = _ISOAP.runSoapInterface("removeFromDB", xmlRequest, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                return_xml = _PDS.removeFromDB(xmlRequest).InnerXml
            End If
            checkForWebServicesReturnValues(return_xml)
            checkReturnStatus(return_xml)
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' An exception is swallowed, leaving the function at its default value, False.
    ''' </summary>
    Public Function removeBelmeMexAgent(ByRef incoming_dataset As DataSet) As Boolean

        Try
            removeBelmeMexAgent = removeFromDB("remove_BelmeMex_agent", incoming_dataset)
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' removes a agent from BelmeMexAgent and AgentOnSite tables
    ''' </summary>
    Public Function removeAgent(ByVal agent_uuid As String, ByVal selected_site As String) As Boolean

        ' Soft-deletes an agent in two passes. Each pass marks the fetched agent rows with
        ' rstat_type_code 2 and saves them through updateDB, after first removing the agent's site
        ' links or group links. Errors in either pass go to DisplayError and set the result to
        ' False, and the second pass still runs after a failure in the first.
        Dim dsBelmeMexAgent As DataSet = New DataSet
        Dim dsAgentOnSiteList As DataSet
        Dim dsAgentOnGroupList As DataSet
        Dim lError_source As String = ""

        'remove belmemex_agent_list
        removeAgent = False
        ' Single quotes in agent_uuid are doubled before being placed in the filter, so ab'c
        ' becomes where agent_uuid='ab''c'.
        dsBelmeMexAgent = getTableDataList("agent", False, "where agent_uuid='" & Microsoft.VisualBasic.Strings.Replace(agent_uuid, "'", "''") & "'")

        If isValidDataset(dsBelmeMexAgent) = True Then
            If isValidDatatable(dsBelmeMexAgent.Tables(0)) = True Then
                dsBelmeMexAgent.DataSetName = "update_agent"
                ' The rename has to come before the loop below, which looks the table up by its
                ' new name.
                dsBelmeMexAgent.Tables("agent").TableName = "q_belmemex_agent_list"
                ' AcceptChanges runs before the edits, so each row changed below ends up Modified,
                ' with its fetched values kept as the Original version.
                dsBelmeMexAgent.AcceptChanges()
                For Each rowBelmemexAgent As DataRow In dsBelmeMexAgent.Tables("q_belmemex_agent_list").Rows
                    rowBelmemexAgent("rstat_type_code") = 2
                Next
                Try
                    ' Site links are removed before the agent rows are saved. The result of
                    ' removeAgentOnSite becomes the function result for now.
                    dsAgentOnSiteList = getAgentOnSiteList("", "", agent_uuid, False, False, "")
                    If isValidDataset(dsAgentOnSiteList) = True Then
                        If isValidDatatable(dsAgentOnSiteList.Tables(0)) = True Then
                            removeAgent = removeAgentOnSite(dsAgentOnSiteList)
                        End If
                    End If
                    ' The Boolean returned by updateDB is not used; only an exception changes the
                    ' outcome.
                    updateDB("editAgent", dsBelmeMexAgent, True, True, selected_site, True)
                Catch ex As Exception
                    ' The error is reported and the function carries on to the second pass.
                    Call DisplayError(ex, "Error pdo 12870")
                    removeAgent = False
                End Try
            End If
        End If

        Try
            'remove belmemex_agent
            dsBelmeMexAgent = getBelmeMexAgent(agent_uuid, False, "")
            If isValidDataset(dsBelmeMexAgent) = True Then
                If isValidDatatable(dsBelmeMexAgent.Tables(0)) = True Then
                    ' The password and data_value columns are dropped before AcceptChanges, so the
                    ' dataset passed to editBelmeMexAgent never carries those values.
                    If dsBelmeMexAgent.Tables(0).Columns.Contains("password") Then
                        dsBelmeMexAgent.Tables(0).Columns.Remove("password")
                    End If
                    If dsBelmeMexAgent.Tables(0).Columns.Contains("data_value") Then
                        dsBelmeMexAgent.Tables(0).Columns.Remove("data_value")
                    End If
                    ' This AcceptChanges follows the column removal and precedes the edits, so the
                    ' rows sent below are Modified without password or data_value.
                    dsBelmeMexAgent.AcceptChanges()
                    For Each rowBelmemexAgent As DataRow In dsBelmeMexAgent.Tables(0).Rows
                        rowBelmemexAgent("rstat_type_code") = 2
                        ' A null logon is replaced with an empty string before the update is sent.
                        If rowBelmemexAgent("logon") Is DBNull.Value Then rowBelmemexAgent("logon") = ""
                    Next
                End If
            End If
            dsAgentOnGroupList = getAgentOnGroupList("", "", agent_uuid, "", False, False, "")
            If isValidDataset(dsAgentOnGroupList) Then
                If isValidDatatable(dsAgentOnGroupList.Tables(0)) Then
                    ' Group links are removed only when rows exist, and this result overwrites the
                    ' one from removeAgentOnSite. So the function returns the result of the last
                    ' link removal that ran; when the agent has no site or group links, it stays
                    ' False whatever updateDB does.
                    If dsAgentOnGroupList.Tables(0).Rows.Count > 0 Then removeAgent = removeAgentOnGroup(dsAgentOnGroupList)
                End If
            End If
            ' As in the first pass, the updateDB result is not checked.
            updateDB("editBelmeMexAgent", dsBelmeMexAgent, True, True, selected_site, True)
        Catch ex As Exception
            Call DisplayError(ex, "Error pdo 12905")
            removeAgent = False
        End Try

    End Function

    ''' <summary>
    ''' Returns False for an invalid dataset without calling removeFromDB. An exception is reported
    ''' through DisplayError and also leaves the result False.
    ''' </summary>
    Public Function removeAgentOnSite(ByRef agent_on_site_dataset As DataSet) As Boolean

        removeAgentOnSite = False
        Try
            If isValidDataset(agent_on_site_dataset) = True Then
                removeAgentOnSite = removeFromDB("removeAgentOnSite", agent_on_site_dataset)
            End If
        Catch ex As Exception
            Call DisplayError(ex, "Error pdo 12933")
        End Try


    End Function


    ''' <summary></summary><param name="asset_org_site">Asset Organization Site</param><param name="asset_UUID">Asset UUID</param><param name="org_segment_site">Original Segment Site</param><param name="org_segment_uuid">Original Segment UUID</param><param name="gmt_installed">Installation Date</param><param name="lc_session_id">LC Session ID</param><param name="dest_segment_site">Destination Segment Site</param><param name="dest_segment_uuid">Destination Segment UUID</param><param name="move_gmt_event">Move Event Date</param><param name="installed_by_agent_site">Installed by Agent Site</param><param name="installed_by_agent_uuid">Installed by Agent UUID</param><param name="is_track">Is Track</param><param name="relative_ord_seq">Relative Order Sequence</param><param name="is_new_session">Is New Session</param><returns>DataSet</returns>
    Public Function moveAsset( _
                ByVal asset_org_site As String, _
                ByVal asset_UUID As String, _
                ByVal org_segment_site As String, _
                ByVal org_segment_uuid As String, _
                ByVal gmt_installed As String, _
                ByVal lc_session_id As String, _
                ByVal dest_segment_site As String, _
                ByVal dest_segment_uuid As String, _
                ByVal move_gmt_event As String, _
                Optional ByVal installed_by_agent_site As String = "", _
                Optional ByVal installed_by_agent_uuid As String = "", _
                Optional ByVal is_track As Boolean = False, _
                Optional ByVal relative_ord_seq As String = "", _
                Optional ByVal is_new_session As Boolean = False) As DataSet

        moveAsset = Nothing
        ' The name and value arrays are paired by index, with 15 entries each, so adding or moving
        ' a parameter means changing both arrays at the same position.
        Dim interface_name_array() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "org_segment_site", "org_segment_uuid", "gmt_installed", "lc_session_id", "dest_segment_site", "dest_segment_uuid", "move_gmt_event", "installed_by_agent_site", "installed_by_agent_uuid", "is_track", "relative_ord_seq", "is_new_session"}
        ' The two Boolean flags are turned into strings through convertCountOnly, because the
        ' value array holds only strings.
        Dim interface_value_array() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, org_segment_site, org_segment_uuid, gmt_installed, lc_session_id, dest_segment_site, dest_segment_uuid, move_gmt_event, installed_by_agent_site, installed_by_agent_uuid, convertCountOnly(is_track), relative_ord_seq, convertCountOnly(is_new_session)}
        Dim error_source As String = ""

        Try
            ' Any exception is swallowed and the function returns Nothing, so callers must test
            ' the result for Nothing rather than expect an error.
            moveAsset = processGetObjectRequest("moveAsset", interface_name_array, interface_value_array, error_source, Nothing, "")
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Sends a reorder request within one segment. Success means only that processGetObjectRequest
    ''' did not throw.
    ''' </summary>
    Public Function reorderAsset( _
               ByVal asset_org_site As String, _
               ByVal asset_UUID As String, _
               ByVal segment_site As String, _
               ByVal segment_uuid As String, _
               ByVal gmt_installed As String, _
               ByVal lc_session_id As String, _
               ByVal relative_ord_seq As String) As Boolean

        Dim dsReturn As DataSet
        reorderAsset = False
        Dim interface_name_array() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "segment_site", "segment_uuid", "gmt_installed", "lc_session_id", "relative_ord_seq"}
        Dim interface_value_array() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, segment_site, segment_uuid, gmt_installed, lc_session_id, relative_ord_seq}
        Dim error_source As String = ""

        Try
            ' The returned dataset is assigned but never read.
            dsReturn = processGetObjectRequest("reorderAsset", interface_name_array, interface_value_array, error_source, Nothing, "")
            reorderAsset = True
        Catch ex As Exception
            reorderAsset = False
        End Try

    End Function

    ''' <summary>
    ''' Sends a request to move a child segment from one parent to another. The eight names and
    ''' eight values are paired by index. An exception is swallowed and Nothing is returned.
    ''' </summary>
    Public Function moveSegment( _
        ByVal child_sg_site As String, _
        ByVal child_segment_uuid As String, _
        ByVal org_parent_site As String, _
        ByVal org_parent_id As String, _
        ByVal dest_parent_site As String, _
        ByVal dest_parent_id As String, _
        Optional ByVal relative_ord_seq As String = "") As DataSet

        moveSegment = Nothing

        Dim interface_name_array() As String = {"sConnectToken", "child_sg_site", "child_segment_uuid", "org_parent_site", "org_parent_id", "dest_parent_site", "dest_parent_id", "relative_ord_seq"}
        Dim interface_value_array() As String = {_connectToken.GetSqlAuthenticationConnectionString, child_sg_site, child_segment_uuid, org_parent_site, org_parent_id, dest_parent_site, dest_parent_id, relative_ord_seq}
        Dim error_source As String = ""

        Try
            moveSegment = processGetObjectRequest("moveSegment", interface_name_array, interface_value_array, error_source, Nothing, "")
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Sends a reorder request for a segment under its parent. Five names pair with five values. It
    ''' returns True when processGetObjectRequest does not throw and False otherwise.
    ''' </summary>
    Public Function reorderSegment( _
                    ByVal segment_site As String, _
                    ByVal segment_uuid As String, _
                    ByVal parent_site As String, _
                    ByVal parent_id As String, _
                    ByVal relative_ord_seq As String) As Boolean

        Dim interface_name_array() As String = {"sConnectToken", "segment_uuid", "parent_site", "parent_id", "relative_ord_seq"}
        Dim interface_value_array() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, parent_site, parent_id, relative_ord_seq}
        Dim error_source As String = ""

        reorderSegment = False
        Try
            processGetObjectRequest("reorderSegment", interface_name_array, interface_value_array, error_source, Nothing, "")
            reorderSegment = True
        Catch ex As Exception
            reorderSegment = False
        End Try


    End Function

    ''' <summary>
    ''' Unlike the removeAsset overloads, this method and the remove wrappers that follow rethrow
    ''' exceptions from removeFromDB instead of returning False.
    ''' </summary>
    Public Function removeSiteSchedule(ByRef site_schedule_dataset As DataSet) As Boolean

        Try
            removeSiteSchedule = removeFromDB("removeSiteSchedule", site_schedule_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeAsSchedule(ByRef as_schedule_dataset As DataSet) As Boolean

        Try
            removeAsSchedule = removeFromDB("removeAsSchedule", as_schedule_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds a one-row as_on_as_schedule_config table from the arguments and removes it through
    ''' removeFromDB. The result of removeFromDB, or its exception, passes straight through.
    ''' </summary>
    Public Function removeAsOnAsScheduleConfig( _
            Optional ByVal as_sched_config_id As String = "", _
            Optional ByVal asset_org_site As String = "", _
            Optional ByVal asset_UUID As String = "") As Boolean

        Dim dsIncoming As New DataSet
        Dim dtAsScheduleConfig As DataTable
        Dim drAsScheduleConfig As DataRow

        ' The dataset is created without a name, so the table name and the interface name are what
        ' identify the content.
        dsIncoming.Tables.Add("as_on_as_schedule_config")
        dsIncoming.Tables("as_on_as_schedule_config").Columns.Add("as_sched_config_id")
        dsIncoming.Tables("as_on_as_schedule_config").Columns.Add("asset_org_site")
        dsIncoming.Tables("as_on_as_schedule_config").Columns.Add("asset_UUID")

        drAsScheduleConfig = dsIncoming.Tables("as_on_as_schedule_config").NewRow
        drAsScheduleConfig("as_sched_config_id") = as_sched_config_id
        drAsScheduleConfig("asset_org_site") = ""
        drAsScheduleConfig("asset_UUID") = asset_UUID
        ' The row is added without AcceptChanges and stays in the Added state; GetXml writes its
        ' values either way.
        dsIncoming.Tables("as_on_as_schedule_config").Rows.Add(drAsScheduleConfig)

        Try
            removeAsOnAsScheduleConfig = removeFromDB("removeAsOnAsScheduleConfig", dsIncoming)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeAsScheduleConfig(ByRef as_schedule_config_dataset As DataSet) As Boolean

        Try
            removeAsScheduleConfig = removeFromDB("removeAsScheduleConfig", as_schedule_config_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeAsScheduleConfigItems(ByRef as_schedule_config_items_dataset As DataSet) As Boolean

        Try
            removeAsScheduleConfigItems = removeFromDB("removeAsScheduleConfigItems", as_schedule_config_items_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeAssetAsSchedule(ByRef asset_as_schedule_dataset As DataSet) As Boolean

        Try
            removeAssetAsSchedule = removeFromDB("removeAssetAsSchedule", asset_as_schedule_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Note the interface name "removeAssetAsScheduleByAsset", which differs from this method's
    ''' name; search for that string when tracing the server side.
    ''' </summary>
    Public Function removeAsScheduleByAsset( _
            Optional ByVal asset_org_site As String = "", _
            Optional ByVal asset_UUID As String = "") As Boolean

        Dim dsIncoming As New DataSet
        Dim dtAsScheduleConfig As DataTable
        Dim drAsScheduleConfig As DataRow

        dsIncoming.Tables.Add("as_schedule")
        dsIncoming.Tables("as_schedule").Columns.Add("asset_org_site")
        dsIncoming.Tables("as_schedule").Columns.Add("asset_UUID")

        drAsScheduleConfig = dsIncoming.Tables("as_schedule").NewRow
        drAsScheduleConfig("asset_org_site") = ""
        drAsScheduleConfig("asset_UUID") = asset_UUID
        dsIncoming.Tables("as_schedule").Rows.Add(drAsScheduleConfig)

        Try
            removeAsScheduleByAsset = removeFromDB("removeAssetAsScheduleByAsset", dsIncoming)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeAsScheduleBySchedID( _
            ByVal as_sched_id As String) As Boolean

        Try
            ' Delegates to removeFromDBByIDs with a single key. For example, as_sched_id "42"
            ' sends one row (as_schedule, as_schedule_id, 42).
            removeAsScheduleBySchedID = removeFromDBByIDs("as_schedule", New String() {"as_schedule_id"}, New String() {as_sched_id})
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same shape as removeAsScheduleByAsset, but the table and interface name target schedule
    ''' configurations.
    ''' </summary>
    Public Function removeAsScheduleConfigByAsset( _
            Optional ByVal asset_org_site As String = "", _
            Optional ByVal asset_UUID As String = "") As Boolean

        Dim dsIncoming As New DataSet
        Dim dtAsScheduleConfig As DataTable
        Dim drAsScheduleConfig As DataRow

        dsIncoming.Tables.Add("as_schedule_config")
        dsIncoming.Tables("as_schedule_config").Columns.Add("asset_org_site")
        dsIncoming.Tables("as_schedule_config").Columns.Add("asset_UUID")

        drAsScheduleConfig = dsIncoming.Tables("as_schedule_config").NewRow
        drAsScheduleConfig("asset_org_site") = ""
        drAsScheduleConfig("asset_UUID") = asset_UUID
        dsIncoming.Tables("as_schedule_config").Rows.Add(drAsScheduleConfig)

        Try
            removeAsScheduleConfigByAsset = removeFromDB("removeAsScheduleConfigByAsset", dsIncoming)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function removeSegment(ByRef segment_dataset As DataSet) As Boolean

        Try
            removeSegment = removeFromDB("removeSegment", segment_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Exceptions from removeFromDB are swallowed here and reported as False.
    ''' </summary>
    Public Function removeAsset(ByRef asset_dataset As DataSet) As Boolean

        Try
            removeAsset = removeFromDB("removeAsset", asset_dataset)
        Catch ex As Exception
            removeAsset = False
        End Try

    End Function

    ''' <summary>
    ''' Builds a one-row asset table in a dataset named "delete_asset_using_asset_id". Any exception
    ''' gives False.
    ''' </summary>
    Public Function removeAsset(ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean

        Try
            Dim remove_asset_dataset As New DataSet("delete_asset_using_asset_id")
            Dim remove_asset_datatable As New DataTable("asset")
            remove_asset_datatable.Columns.Add("asset_org_site")
            remove_asset_datatable.Columns.Add("UUID")
            remove_asset_datatable.AcceptChanges()
            Dim remove_row As DataRow = CType(remove_asset_datatable.NewRow, DataRow)
            remove_row.Item("asset_org_site") = ""
            remove_row.Item("UUID") = asset_uuid
            remove_asset_datatable.Rows.Add(remove_row)
            remove_asset_dataset.Tables.Add(remove_asset_datatable)
            remove_asset_dataset.AcceptChanges()
            ' The interface name is all lower case and differs from the dataset name; both are
            ' passed as written.
            removeAsset = removeFromDB("removeassetusingassetid", remove_asset_dataset)
        Catch ex As Exception
            removeAsset = False
        End Try

    End Function

    ''' <summary>
    ''' Builds a one-row eam table keyed by eam_uuid and sends it as "removeeamusingeamuuid". Any
    ''' exception gives False.
    ''' </summary>
    Public Function removeEAMAndConfiguration(ByVal eam_uuid As String) As Boolean

        Try
            Dim remove_eam_dataset As New DataSet("delete_eam_using_eam_uuid")
            Dim remove_eam_datatable As New DataTable("eam")
            remove_eam_datatable.Columns.Add("eam_uuid")
            remove_eam_datatable.AcceptChanges()
            Dim remove_row As DataRow = CType(remove_eam_datatable.NewRow, DataRow)
            remove_row.Item("eam_uuid") = eam_uuid
            remove_eam_datatable.Rows.Add(remove_row)
            remove_eam_dataset.Tables.Add(remove_eam_datatable)
            remove_eam_dataset.AcceptChanges()
            removeEAMAndConfiguration = removeFromDB("removeeamusingeamuuid", remove_eam_dataset)
        Catch ex As Exception
            removeEAMAndConfiguration = False
        End Try

    End Function

    Public Function removeAssetAA(ByRef asset_aa_dataset As DataSet) As Boolean

        removeAssetAA = False

        '1.  Make sure dataset is valid
        If isValidDataset(asset_aa_dataset) = False Then Exit Function

        '2.  Copy the asset aa's
        Dim dsAssetAA As DataSet = copySelectionToNewDataset(asset_aa_dataset.Tables(0), "rstat_type_code = '0'", "removeAssetAA")
        ' Only rows whose rstat_type_code equals '0' are copied into a new dataset named
        ' removeAssetAA. If isValidDataset rejects that copy, no request is sent and the result
        ' stays False.
        If isValidDataset(dsAssetAA) = False Then Exit Function

        '3.  Remove the selected asset aa's
        Try
            ' The filtered copy is sent, not the caller's dataset, so rows with other status codes
            ' are never removed here.
            removeAssetAA = removeFromDB("removeAssetAA", dsAssetAA)
        Catch ex As Exception
            removeAssetAA = False
        End Try

    End Function



#End Region

#End Region

End Class
End Namespace
