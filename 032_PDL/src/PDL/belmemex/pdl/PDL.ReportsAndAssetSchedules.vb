' Fetches watch lists, last test events, report data and asset and segment schedule records from
' the back-end interface as DataSets, as part of the PDL class. The report and test event methods
' build a request with buildInterfaceReqXML from the connection string and parallel parameter name
' and value arrays, and add the asset list's XML as a "data" node. They send it through _ISOAP
' when _connectToken.isWebServices is set, and otherwise call the matching _PDS method. They then
' check the reply, merge buildReturnDataset output into one DataSet and pass it through
' MultiLang.TranslateDataset. The schedule methods hand their arrays to getList or
' processGetObjectRequest instead. The report methods return Nothing when a request fails, while
' the list methods rethrow.
Option Explicit On
Imports belmemex.util.General
Imports System.Xml
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region "Member Variables"

    '   private instance objects
#End Region

#Region "WatchList Members"

    ''' <summary>
    ''' Forwards to getWatchList with the third and fourth arguments fixed at False and True,
    ''' passing the id, agent and count_only filter through unchanged. Any exception from
    ''' getWatchList reaches the caller, because the Catch only rethrows it.
    ''' </summary>
    Public Function getWatchListList(Optional ByVal watch_list_id As String = "",
                                     Optional ByVal belmemex_agent_uuid As String = "",
                                     Optional ByVal count_only As Boolean = False) As DataSet
        Try
            Return getWatchList(watch_list_id, belmemex_agent_uuid, False, True, count_only)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "TestEvent members"

    ''' <summary>
    ''' Wraps a single asset UUID in a one-table, one-row DataSet whose only column is asset_UUID,
    ''' so the dataset overload below can serve one asset. AcceptChanges leaves the row Unchanged
    ''' before the dataset is serialized with GetXml in that overload.
    ''' </summary>
    Public Function getLastTestEvent(ByVal asset_uuid As String, ByVal test_type_id As String, Optional ByVal is_baseline As Boolean = False) As DataSet
        Dim ds As New DataSet()
        'munging dataset definition
        Dim r As DataRow = Nothing
        Dim dt As New DataTable()
        dt.Columns.Add("asset_UUID")
        r = dt.NewRow()
        r.Item("asset_UUID") = asset_uuid
        dt.Rows.Add(r)
        ds.Tables.Add(dt)
        ds.AcceptChanges()

        Return getLastTestEvent(ds, test_type_id, is_baseline)
    End Function

    ''' <summary>
    ''' Sends the asset list through the "getLastBaselineTestEvent" interface for both baseline and
    ''' non-baseline calls; the choice travels only as the converted isBaseline parameter. Each
    ''' dataset returned by ConvertDatasetToArray (called with 50) is sent as a separate request,
    ''' and the replies are merged. Any exception in any request makes the whole method return
    ''' Nothing, so results already merged for earlier datasets are dropped.
    ''' </summary>
    Public Function getLastTestEvent(ByRef asset_list_dataset As DataSet, ByVal test_type_id As String, Optional ByVal is_baseline As Boolean = False) As DataSet
        ' The Boolean flag goes through the same convertCountOnly conversion used for count_only
        ' elsewhere, so the back end gets it in the same form as the other flags.
        Dim isBaseline As String = convertCountOnly(is_baseline)
        Dim p_names() = {"sConnectToken", "test_type_id", "isBaseline"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, test_type_id, isBaseline}
        Dim ds_return As New DataSet
        Dim r As DataRow = Nothing
        Dim fname As String = "getLastBaselineTestEvent"

        Try
            Dim xmlIn As XmlDocument
            Dim retXML As String
            ' The request loop below runs once for each dataset in this array.
            Dim dsA = BelmemexDataset.ConvertDatasetToArray(asset_list_dataset, 50)

            For Each ds In dsA
                xmlIn = New XmlDocument
                ' Each request is built fresh from the same name and value arrays, so only the
                ' attached data differs between iterations.
                xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
                ' Adds this dataset's XML as a "data" node under the "<fname>_req" element, giving
                ' for example "getLastBaselineTestEvent_req".
                buildNode(xmlIn, fname & "_req", "data", ds.GetXml)
                ' The transport is chosen per request from the connection token: the SOAP client
                ' when web services are in use, otherwise the direct _PDS call. Both branches
                ' yield the reply as an XML string.
                If _connectToken.isWebServices Then
                    retXML = _ISOAP.runSoapInterface("getLastBaselineTestEvent", xmlIn, , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    Dim outObj = _PDS.getLastBaselineTestEvent(xmlIn)
                    retXML = outObj.InnerXml
                End If
                ' Both checks run before the reply is merged. If either throws, the Catch returns
                ' Nothing for the whole call.
                checkForWebServicesReturnValues(retXML)
                checkReturnStatus(retXML)
                ds_return.Merge(buildReturnDataset(retXML))
                ' Display times are added only when a timezone is set. The call gets the whole
                ' merged dataset, not just the rows from this reply.
                If Not _pdoTimezone Is Nothing Then addDisplayTimes(ds_return, _pdoTimezone)
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        ' Translation runs once, on the combined result of all requests.
        Return MultiLang.TranslateDataset(ds_return)
    End Function

    ''' <summary>
    ''' Looks up all test events of the given type for one asset through getTestEventsByAssetList,
    ''' leaving the node, location, sort and tag filters empty. It then returns what getLastUpdated
    ''' derives from the gmt_event column of that result.
    ''' </summary>
    Function getLastTestEventString(ByVal asset_org_site As String, ByVal asset_UUID As String,
                                    ByVal test_type_id As String,
                                    Optional ByVal belmemex_as_sect_id As String = "") As String
        Dim results As DataSet
        Dim num_rows As String = ""
        Dim belmemex_nc_nb_uuid As String = ""
        Dim belmemex_mloc_nb_uuid As String = ""
        Dim sort_by_fields As String = ""
        Dim evt_tag_list As String = ""

        results = getTestEventsByAssetList("", asset_UUID,
                                           belmemex_nc_nb_uuid, belmemex_mloc_nb_uuid, belmemex_as_sect_id, test_type_id,
                                           sort_by_fields, evt_tag_list, False, num_rows)
        Return getLastUpdated(results, "gmt_event")
    End Function


    ''' <summary>
    ''' Splits the asset list with ConvertDatasetToArray (called with 50) and sends one request per
    ''' dataset. The optional measurement location type list is held in a separate dataset, mloc_ds,
    ''' and merged into every request, so each request carries the full type list. Any exception
    ''' during the requests returns Nothing.
    ''' </summary>
    Public Function getReportTestScalarData(ByRef asset_list_dataset As DataSet, ByVal test_type_id As String,
                                            Optional ByRef mloc_type_list As IList = Nothing) As DataSet
        Dim p_names() = {"sConnectToken", "test_type_id"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, test_type_id}
        Dim ds_return As DataSet = New DataSet

        Dim fname As String = "getReportTestScalarData"
        Dim xmlIn As XmlDocument
        Dim retXML As String
        Dim mloc_ds As DataSet = New DataSet
        Try
            ' Without a list, mloc_ds stays empty and the merge below adds no tables.
            If Not mloc_type_list Is Nothing Then

                mloc_ds.Tables.Add("mloc_type_list")
                mloc_ds.Tables("mloc_type_list").Columns.Add("belmemex_mloc_type_id")

                For Each item As String In mloc_type_list
                    ' LoadDataRow with True adds each item as an Unchanged row. The table has no
                    ' primary key, so no row is ever matched and duplicate items each become their
                    ' own row.
                    mloc_ds.Tables("mloc_type_list").LoadDataRow(New String() {item}, True)
                Next
            End If

        Catch ex As Exception

        End Try
        ' An exception while building the type table is caught and ignored above, so the requests
        ' still go ahead with whatever rows were built.
        Dim aldArray As DataSet()
        Try

            aldArray = BelmemexDataset.ConvertDatasetToArray(asset_list_dataset, 50)

            For Each ald In aldArray
                xmlIn = New XmlDocument
                ' Merges a copy of the type table into this dataset before it is serialized, so
                ' its XML holds both the assets and the mloc_type_list table.
                ald.Merge(mloc_ds.Copy)
                xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
                buildNode(xmlIn, fname & "_req", "data", ald.GetXml)
                If _connectToken.isWebServices Then
                    retXML = _ISOAP.runSoapInterface("getReportTestScalarData", xmlIn, , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    Dim outObj = _PDS.getReportTestScalarData(xmlIn)
                    retXML = outObj.InnerXml
                End If
                checkForWebServicesReturnValues(retXML)
                checkReturnStatus(retXML)
                ds_return.Merge(buildReturnDataset(retXML))
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        ' Replies from all requests are merged before translation, so the caller receives one
        ' DataSet.
        Return MultiLang.TranslateDataset(ds_return)
    End Function
    ''' <summary>
    ''' Unlike the scalar report, this method sends the whole asset list in a single request without
    ''' splitting it. The type list is written into the caller's dataset rather than into a separate
    ''' dataset. Any exception during the request returns Nothing.
    ''' </summary>
    Public Function getReportTestEventNumData(ByRef asset_list_dataset As DataSet, ByVal test_type_id As String,
                                              Optional ByRef mloc_type_list As IList = Nothing) As DataSet
        Dim p_names() = {"sConnectToken", "test_type_id"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, test_type_id}
        Dim ds_return As DataSet = New DataSet

        Dim fname As String = "getReportTestEventNumData"
        Dim xmlIn As XmlDocument
        Dim retXML As String

        Try
            If Not mloc_type_list Is Nothing Then

                ' The type table is added to the caller's dataset itself, so it is still there
                ' after the call. If the dataset already holds a table of this name, that table
                ' is replaced, so the current list is sent.
                If asset_list_dataset.Tables.Contains("mloc_type_list") Then asset_list_dataset.Tables.Remove("mloc_type_list")
                ' The table gets a single column, belmemex_mloc_type_id, and one row per list
                ' item. Items are loaded in list order, and duplicates are kept.
                asset_list_dataset.Tables.Add("mloc_type_list")
                asset_list_dataset.Tables("mloc_type_list").Columns.Add("belmemex_mloc_type_id")

                For Each item As String In mloc_type_list
                    asset_list_dataset.Tables("mloc_type_list").LoadDataRow(New String() {item}, True)
                Next
            End If

        Catch ex As Exception

        End Try

        Try
            xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
            ' The XML sent includes the mloc_type_list table added above whenever a list was
            ' given.
            buildNode(xmlIn, fname & "_req", "data", asset_list_dataset.GetXml)
            If _connectToken.isWebServices Then
                retXML = _ISOAP.runSoapInterface("getReportTestEventNumData", xmlIn,
                                                 , _connectToken.GetSqlAuthenticationConnectionString).InnerXml

            Else
                Dim outObj = _PDS.getReportTestEventNumData(xmlIn)
                retXML = outObj.InnerXml
            End If
            checkForWebServicesReturnValues(retXML)
            checkReturnStatus(retXML)
            ' Only one reply is merged, so ds_return holds exactly what buildReturnDataset
            ' produced for it.
            ds_return.Merge(buildReturnDataset(retXML))
        Catch ex As Exception
            Return Nothing
        End Try
        Return MultiLang.TranslateDataset(ds_return)
    End Function
    ''' <summary>
    ''' Sends the asset list in the datasets returned by ConvertDatasetToArray (called with 50), one
    ''' request each, with only the connection string as a parameter. All replies are merged into
    ''' one result. An exception in any request returns Nothing, even when earlier requests
    ''' succeeded.
    ''' </summary>
    Public Function getReportAssetInventory(ByRef assets_list_dataset As DataSet) As DataSet
        Dim p_names() = {"sConnectToken"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim ds_return As DataSet = New DataSet

        Dim fname As String = "getReportAssetInventory"
        Try
            Dim alsArray As DataSet()
            Dim als As DataSet
            Dim xmlIn As XmlDocument
            Dim retXML As String
            alsArray = BelmemexDataset.ConvertDatasetToArray(assets_list_dataset, 50)

            For Each als In alsArray
                ' A new request document is built on each pass, so nothing from one request
                ' carries over into the next.
                xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
                buildNode(xmlIn, fname & "_req", "data", als.GetXml)
                If _connectToken.isWebServices Then
                    retXML = _ISOAP.runSoapInterface("getReportAssetInventory", xmlIn,
                                                     , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    Dim outObj = _PDS.getReportAssetInventory(xmlIn)
                    retXML = outObj.InnerXml
                End If
                checkForWebServicesReturnValues(retXML)
                checkReturnStatus(retXML)
                ' Replies are merged in the order the datasets are sent.
                ds_return.Merge(buildReturnDataset(retXML))
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return MultiLang.TranslateDataset(ds_return)
    End Function
    ''' <summary>
    ''' Sends the whole asset list in one request. When a node type list is given, it is first
    ''' stored in the caller's dataset as table belmemex_nc_type_list. Because the parameter is
    ''' ByRef, that table stays in the caller's dataset after the call returns.
    ''' </summary>
    Public Function getReportAssetNumData(ByRef asset_list_dataset As DataSet,
                                          Optional ByRef belmemex_nc_type_list As IList = Nothing) As DataSet
        Dim p_names() = {"sConnectToken"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim ds_return As DataSet = New DataSet

        Dim fname As String = "getReportAssetNumData"
        Dim xmlIn As XmlDocument
        Dim retXML As String


        Try
            If Not belmemex_nc_type_list Is Nothing Then

                ' A table of this name already in the dataset is replaced, so the current list
                ' is sent.
                If asset_list_dataset.Tables.Contains("belmemex_nc_type_list") Then asset_list_dataset.Tables.Remove("belmemex_nc_type_list")
                asset_list_dataset.Tables.Add("belmemex_nc_type_list")
                ' The column name belmemex_nc_type_id is what the request XML carries for each
                ' type item, with one row per list entry.
                asset_list_dataset.Tables("belmemex_nc_type_list").Columns.Add("belmemex_nc_type_id")

                For Each item As String In belmemex_nc_type_list
                    asset_list_dataset.Tables("belmemex_nc_type_list").LoadDataRow(New String() {item}, True)
                Next
            End If

        Catch ex As Exception

        End Try

        Try

            xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
            ' The dataset's XML, including any type table added above, becomes the request's
            ' "data" node.
            buildNode(xmlIn, fname & "_req", "data", asset_list_dataset.GetXml)
            If _connectToken.isWebServices Then
                retXML = _ISOAP.runSoapInterface("getReportAssetNumData", xmlIn,
                                                 , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                Dim outObj = _PDS.getReportAssetNumData(xmlIn)
                retXML = outObj.InnerXml
            End If
            checkForWebServicesReturnValues(retXML)
            checkReturnStatus(retXML)
            ds_return.Merge(buildReturnDataset(retXML))
        Catch ex As Exception
            Return Nothing
        End Try
        Return MultiLang.TranslateDataset(ds_return)
    End Function

    ''' <summary>
    ''' Works the same way as getReportAssetNumData, with the same optional type table written into
    ''' the caller's dataset. It differs only in the interface it calls, getReportAssetChrData, in
    ''' both the SOAP and direct branches.
    ''' </summary>
    Public Function getReportAssetChrData(ByRef asset_list_dataset As DataSet,
                                          Optional ByRef belmemex_nc_type_list As IList = Nothing) As DataSet


        Dim p_names() = {"sConnectToken"}
        Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim ds_return As DataSet = New DataSet

        Dim fname As String = "getReportAssetChrData"
        Dim xmlIn As XmlDocument
        Dim retXML As String

        Try
            If Not belmemex_nc_type_list Is Nothing Then

                ' A table of this name already in the dataset is replaced, so the current list
                ' is sent.
                If asset_list_dataset.Tables.Contains("belmemex_nc_type_list") Then asset_list_dataset.Tables.Remove("belmemex_nc_type_list")
                asset_list_dataset.Tables.Add("belmemex_nc_type_list")
                asset_list_dataset.Tables("belmemex_nc_type_list").Columns.Add("belmemex_nc_type_id")

                For Each item As String In belmemex_nc_type_list
                    asset_list_dataset.Tables("belmemex_nc_type_list").LoadDataRow(New String() {item}, True)
                Next
            End If

        Catch ex As Exception

        End Try

        Try
            xmlIn = buildInterfaceReqXML("belmemex_interface", fname, p_names, p_values)
            ' A type table left in the dataset by an earlier call is replaced above only when a
            ' new list is given. With no list, any old table stays in the dataset and is sent as
            ' well.
            buildNode(xmlIn, fname & "_req", "data", asset_list_dataset.GetXml)
            If _connectToken.isWebServices Then
                retXML = _ISOAP.runSoapInterface("getReportAssetChrData", xmlIn,
                                                 , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                Dim outObj = _PDS.getReportAssetChrData(xmlIn)
                retXML = outObj.InnerXml
            End If
            checkForWebServicesReturnValues(retXML)
            checkReturnStatus(retXML)
            ds_return.Merge(buildReturnDataset(retXML))
        Catch ex As Exception
            Return Nothing
        End Try
        Return MultiLang.TranslateDataset(ds_return)
    End Function
#End Region

#Region "Asset Schedule Members"
    ''' <summary>
    ''' Passes every filter to getList as parallel arrays, where the name at each position pairs
    ''' with the value at the same position. Adding or reordering a filter means changing both
    ''' arrays together. Empty strings are sent as they are. row_count and data_definition_dataset
    ''' are ByRef and are handed to getList unchanged.
    ''' </summary>
    Public Function getAssetScheduleList(Optional ByVal as_schedule_id As String = "",
                                         Optional ByVal asset_org_site As String = "",
                                         Optional ByVal asset_UUID As String = "", Optional ByVal as_sched_config_id As String = "",
                                         Optional ByVal GMT_sched_min As String = "", Optional ByVal GMT_sched_max As String = "",
                                         Optional ByVal GMT_sched_created_min As String = "", Optional ByVal GMT_sched_created_max As String = "",
                                         Optional ByVal assigned_agent_site As String = "", Optional ByVal assigned_agent_uuid As String = "",
                                         Optional ByVal by_agent_site As String = "", Optional ByVal by_agent_uuid As String = "",
                                         Optional ByVal count_only As Boolean = False, Optional ByVal structure_only As Boolean = False,
                                         Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            Dim p_names() = {"sConnectToken", "as_schedule_id", "asset_org_site", "asset_UUID", "as_sched_config_id",
                             "GMT_SCHED_MIN", "GMT_SCHED_MAX", "GMT_sched_created_min", "GMT_sched_created_max",
                             "assigned_agent_site", "assigned_agent_uuid", "by_agent_site", "by_agent_uuid",
                             "structure_only", "count_only"}
            ' The two Boolean flags are converted with convertCountOnly, and they keep the
            ' structure_only, count_only order of the name array.
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, as_schedule_id, asset_org_site, asset_UUID, as_sched_config_id,
                              GMT_sched_min, GMT_sched_max, GMT_sched_created_min, GMT_sched_created_max,
                              assigned_agent_site, assigned_agent_uuid, by_agent_site, by_agent_uuid,
                              convertCountOnly(structure_only), convertCountOnly(count_only)}
            Dim ds As DataSet
            ds = getList("getAssetScheduleList", p_names, p_values, row_count, data_definition_dataset)
            ' The schedule_detail column of table q_belmemex_as_schedule is decoded only when
            ' isValidDataset accepts the result. AcceptChanges then marks the decoded values as
            ' Unchanged, so they do not show up as pending edits.
            If isValidDataset(ds) Then
                asciiDecodeDataColumn(ds, "schedule_detail", "q_belmemex_as_schedule")
                ds.AcceptChanges()
            End If

            Return ds

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' One segment schedule with its schedule_detail decoded, for the Message Center's schedule
    ''' messages of type SegmentSchedule. Its rows come back in table "q_belmemex_as_schedule",
    ''' the table the asset schedules use, which is the one the caller reads.
    ''' </summary>
    Public Function getSegmentScheduleList(ByVal sg_schedule_id As String,
                                           Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        ' Sends only the segment schedule id, then applies the same decode and AcceptChanges steps
        ' as the asset schedule list, on the same table name.
        Try
            Dim p_names() = {"sConnectToken", "sg_schedule_id"}
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, sg_schedule_id}
            Dim ds As DataSet
            ds = getList("getSegmentScheduleList", p_names, p_values, row_count, data_definition_dataset)
            If isValidDataset(ds) Then
                asciiDecodeDataColumn(ds, "schedule_detail", "q_belmemex_as_schedule")
                ds.AcceptChanges()
            End If
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Calls the same getAssetScheduleList interface with only the structure and count flags, with
    ''' structure_only defaulting to True. The result table is renamed from q_belmemex_as_schedule
    ''' to as_schedule.
    ''' </summary>
    Public Function getAssetScheduleTemplate(Optional ByVal structure_only As Boolean = True,
                                         Optional ByVal count_only As Boolean = False,
                                         Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            Dim p_names() = {"sConnectToken", "structure_only", "count_only"}
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString,
                              convertCountOnly(structure_only), convertCountOnly(count_only)}
            Dim ds As DataSet
            ds = getList("getAssetScheduleList", p_names, p_values, row_count, data_definition_dataset)
            ' The rename happens before validation, so the decode step below has to name the new
            ' table, as_schedule.
            ds.Tables("q_belmemex_as_schedule").TableName = "as_schedule"
            If isValidDataset(ds) Then
                asciiDecodeDataColumn(ds, "schedule_detail", "as_schedule")
                ds.AcceptChanges()
            End If

            Return ds

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Fetches schedule configurations through getList with no decoding or renaming. active_only
    ''' defaults to True, unlike the other flags. Its position in the arrays, before structure_only
    ''' and count_only, must match in both the name and value arrays.
    ''' </summary>
    Public Function getAsScheduleConfigList(Optional ByVal sched_config_id As String = "",
                                         Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "",
                                         Optional ByVal by_agent_site As String = "", Optional ByVal by_agent_uuid As String = "",
                                         Optional ByVal belmemex_as_class_id As String = "", Optional ByVal belmemex_as_type_id As String = "",
                                         Optional ByVal structure_only As Boolean = False, Optional ByVal active_only As Boolean = True,
                                         Optional ByVal count_only As Boolean = False,
                                         Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            ' The creation range is sent under the names GMT_CREATED_MIN and GMT_CREATED_MAX, and
            ' the config id under as_sched_config_id, regardless of the parameter names used in
            ' this signature.
            Dim p_names() = {"sConnectToken", "as_sched_config_id", "GMT_CREATED_MIN", "GMT_CREATED_MAX", "by_agent_site", "by_agent_uuid", "belmemex_as_class_id", "belmemex_as_type_id", "active_only", "structure_only", "count_only"}
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString, sched_config_id, min_gmt_created,
                              max_gmt_created, by_agent_site, by_agent_uuid, belmemex_as_class_id, belmemex_as_type_id,
                              convertCountOnly(active_only), convertCountOnly(structure_only), convertCountOnly(count_only)}

            Return getList("getAsScheduleConfigList", p_names, p_values, row_count, data_definition_dataset)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Requests only the structure of the configuration list by default. The returned table
    ''' q_belmemex_as_sched_config_list is renamed to as_schedule_config, so callers find it under
    ''' that name.
    ''' </summary>
    Public Function getAsScheduleConfigTemplate(Optional ByVal structure_only As Boolean = True,
                                         Optional ByVal count_only As Boolean = False,
                                         Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            Dim p_names() = {"sConnectToken", "structure_only", "count_only"}
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString,
                              convertCountOnly(structure_only), convertCountOnly(count_only)}
            Dim ds As DataSet
            ds = getList("getAsScheduleConfigList", p_names, p_values, row_count, data_definition_dataset)
            ds.Tables("q_belmemex_as_sched_config_list").TableName = "as_schedule_config"
            Return ds
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Uses processGetObjectRequest, not getList, with structure_only fixed at True and count_only
    ''' at False. row_count is a local variable, so any count written to it is not returned. Only
    ''' data_definition_dataset reaches the caller by reference.
    ''' </summary>
    Public Function getAsScheduleConfigDataSetTemplate(Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Dim structure_only As Boolean = True
        Dim count_only As Boolean = False
        Dim row_count As String = ""
        Try
            Dim p_names() = {"sConnectToken", "structure_only", "count_only"}
            Dim p_values() = {_connectToken.GetSqlAuthenticationConnectionString,
                              convertCountOnly(structure_only), convertCountOnly(count_only)}

            Dim ds As DataSet = processGetObjectRequest("getAsScheduleConfigDataSetTemplate", p_names, p_values, row_count, data_definition_dataset)

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class

End Namespace
