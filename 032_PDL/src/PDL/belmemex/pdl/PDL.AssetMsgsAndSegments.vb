' Retrieves asset messages, asset-to-segment links, last health level changes, counts and asset
' type or group details from a back end, and removes asset-segment links. Each request method
' pairs an argument name list with a value list by position, wraps them in request XML with
' buildInterfaceReqXML, and sends it through _ISOAP when _connectToken.isWebServices is set, or
' through _PDS otherwise. The reply XML is checked and then turned into a DataSet. The asset-list
' message queries split the caller's assets into batches of at most _maxQueryReturnFilter rows,
' send one request per batch and merge the replies into one dataset. Simpler lookups hand their
' arrays to getList or processGetObjectRequest.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Data
Imports System.Xml
Imports System.Data.SqlClient
Imports belmemex.util
Imports System.Text
Imports System.Net.Mail
Imports System.Math

Namespace PDL.belmemex.pdl

    Partial Public Class PDL
        Implements ICloneable

        ''' <summary>
        ''' Returns the last health level change rows for one site or for a list of assets, after
        ''' passing them through MultiLang.TranslateDataset. In list mode (is_multi True)
        ''' asset_list_dataset must hold a valid first table, or the method returns Nothing at once.
        ''' </summary>
        Public Function getAssetLastHealthLevelChange(ByVal is_multi As Boolean, Optional ByVal asset_org_site As String = "", Optional ByRef asset_list_dataset As DataSet = Nothing, Optional ByVal lc_health_level_id As String = "", Optional ByVal eam_linked_assets As Boolean = False) As DataSet
            Dim rows_queryds, asset_queryds As New DataSet

            Dim procName As String = "getAssetLastHealthLevelChange"

            Dim asset_org_site_temp As String = asset_org_site
            Dim asset_temp_ds As DataSet
            Dim asset_list_ds As New ArrayList()

            Dim asset_list_array_Rows() As DataRow
            Dim asset_list_array As New ArrayList

            Dim asset_filter As String = ""

            ' The name and value lists are matched by position, so any argument added later must
            ' go into both lists at the same index, as the segment_site branch below does.
            Dim argnames As New ArrayList(New String() {"sConnectToken", "lc_health_level_id", "IsAssetList", "eam_linked_assets"})
            ' is_multi and eam_linked_assets are sent in the string form produced by
            ' convertCountOnly, which is the same conversion used for count_only flags further
            ' down.
            Dim argvalues As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString(), lc_health_level_id, convertCountOnly(is_multi), convertCountOnly(eam_linked_assets)})

            If is_multi = True Then
                If Not isValidDataset(asset_list_dataset) Then
                    Return Nothing
                End If

                ' An empty site means the whole first table is copied into asset_queryds. Any
                ' other site keeps only rows whose asset_org_site equals it, and the same
                ' expression is kept in asset_filter for the row selection below.
                If (asset_org_site = "") Then
                    asset_queryds = copyTableToNewDataset(asset_list_dataset.Tables(0), asset_list_dataset.DataSetName)
                Else
                    asset_queryds = copySelectionToNewDataset(asset_list_dataset.Tables(0), "asset_org_site = '" & asset_org_site & "'", asset_list_dataset.DataSetName)
                    asset_filter = "asset_org_site = '" & asset_org_site & "'"
                End If

                Dim asset_remainder As Integer = 0
                ' Select with an empty filter string returns every row, so without a site all
                ' assets are selected.
                asset_list_array_Rows = asset_list_dataset.Tables(0).Select(asset_filter)

                For dsi As Integer = 0 To asset_list_array_Rows.Length - 1 Step 50
                    asset_remainder = asset_list_array_Rows.Length - (dsi + 0)

                    For item_index As Integer = 0 To asset_remainder - 1
                        asset_list_array.Add(asset_list_array_Rows(item_index + dsi))
                    Next

                    ' ToArray takes the element type from the first collected row, which gives a
                    ' typed DataRow array for datasetFromRowset. The list is never empty here,
                    ' because the outer loop only runs while dsi is below the row count.
                    asset_list_ds.Add(datasetFromRowset(asset_list_array.ToArray(asset_list_array(0).GetType()), asset_list_dataset.Tables(0).TableName, "New Dataset"))
                    asset_list_array.Clear()
                Next
            Else
                ' In single mode asset_queryds is still the empty DataSet created at the top, so
                ' the request's data node carries no asset rows and the site travels as an
                ' argument instead.
                asset_list_ds.Add(asset_queryds)
                ' A site of "-1" leaves out the segment_site argument entirely, while any other
                ' value, including the default empty string, is sent.
                If asset_org_site <> "-1" Then
                    argnames.Add("segment_site")
                    argvalues.Add(asset_org_site)
                End If
            End If

            Dim req As XmlDocument = buildInterfaceReqXML("belmemex_interface", procName, argnames.ToArray(GetType(String)), argvalues.ToArray(GetType(String)))
            ' The selected asset rows go into the request as a "data" child of the
            ' "<procName>_req" node, in DataSet XML form.
            buildNode(req, procName & "_req", "data", asset_queryds.GetXml())

            Try
                Dim ret, value, retval As Object
                If _connectToken.isWebServices Then
                    'Call Web Services Interface
                    ret = _ISOAP.runSoapInterface("getAssetLastHealthLevelChange", req, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    'PDS or SOAP object: result depends on whether PDS sets value by reference or simply returns it
                    retval = _PDS.getAssetLastHealthLevelChange(req)
                    If IsNothing(retval) Then
                        'Return value set/changed by method in PDS object
                        value = req
                    Else
                        'Return value returned by method in PDS object
                        value = CType(retval, XmlDocument)
                    End If
                    ' Both branches reduce the reply to its InnerXml string, so the checks and
                    ' parsing below see the same input whichever transport was used.
                    ret = value.InnerXml
                End If
                ' The reply is checked for web service return values and return status before
                ' buildReturnDataset parses it, so a reply carrying an error status is looked at
                ' before any rows are merged.
                checkForWebServicesReturnValues(ret)
                checkReturnStatus(ret)
                rows_queryds.Merge(buildReturnDataset(ret))
            Catch ex As Exception
                Throw ex
            End Try
            ' rows_queryds starts empty, so a reply with no rows still returns an empty but
            ' translated DataSet rather than Nothing.
            Return MultiLang.TranslateDataset(rows_queryds)

        End Function

        ''' <summary>
        ''' Returns messages for a list of assets, sending the asset UUIDs in batches. In list mode
        ''' the assets come from asset_list_dataset; otherwise ui_multiselection_dataset only
        ''' supplies a table layout with asset_org_site and asset_UUID columns, and asset_UUID
        ''' supplies the single asset.
        ''' </summary>
        Public Function getAssetMsgListByAsList(ByVal is_multi As Boolean, Optional ByVal asset_org_site As String = "", Optional ByRef asset_UUID As String = "", Optional ByRef asset_list_dataset As DataSet = Nothing, Optional ByVal msg_type_id As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal is_show_body As Boolean = False, Optional ByVal ui_multiselection_dataset As DataSet = Nothing) As DataSet

            Dim asset_list_ds, select_as_ds, rows_queryds As New DataSet
            Dim procName As String = "getAssetMsgListByAsList"
            Dim asset_temp_ds As ArrayList = New ArrayList()
            Dim asset_list_array As ArrayList = New ArrayList()

            Dim asset_filter As String = ""

            Dim asset_on_segment As New DataSet()

            ' These filter arguments are the same for every batch; only the data node changes from
            ' one request to the next. bShowMsg carries is_show_body.
            Dim argnames As New ArrayList(New String() {"sConnectToken", "msg_type_id", "min_gmt_created", "max_gmt_created", "bShowMsg"})
            Dim argvalues As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString(), msg_type_id, min_gmt_created, max_gmt_created, is_show_body})


            ' List mode works on a copy of asset_list_dataset and keeps only its asset_org_site
            ' and asset_UUID columns, so the caller's dataset is left unchanged.
            If is_multi = True Then
                asset_list_ds = asset_list_dataset.Copy()
                For i As Int16 = 0 To asset_list_ds.Tables(0).Columns.Count - 1
                    If ((asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_org_site") And (asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_UUID")) Then
                        asset_list_ds.Tables(0).Columns.Remove(asset_list_dataset.Tables(0).Columns(i).ColumnName)
                    End If
                Next
            Else
                ' In single mode the caller's ui_multiselection_dataset is used directly, not
                ' copied, so clearing its first table here also removes the rows the caller holds
                ' in that object.
                asset_list_ds = ui_multiselection_dataset
                asset_list_ds.Tables(0).Clear()
                Dim newrow As DataRow = asset_list_ds.Tables(0).NewRow()
                newrow("asset_org_site") = ""
                newrow("asset_UUID") = asset_UUID
                asset_list_ds.Tables(0).Rows.Add(newrow)
            End If

            ' Clone copies only the schema, so select_as_ds starts as an empty batch buffer with
            ' the same columns.
            select_as_ds = asset_list_ds.Clone

            Dim tcount As Integer = 0
            For dsi As Long = 0 To asset_list_ds.Tables(0).Rows.Count - 1
                tcount += 1
                Dim newrow As DataRow = select_as_ds.Tables(0).NewRow()
                newrow("asset_UUID") = asset_list_ds.Tables(0).Rows(dsi).Item("asset_UUID").ToString
                select_as_ds.Tables(0).Rows.Add(newrow)

                ' A request is sent when the buffer reaches _maxQueryReturnFilter rows or at the
                ' last asset. For example, with 250 assets and a limit of 100, requests go out
                ' after the 100th, 200th and 250th rows, carrying 100, 100 and 50 UUIDs.
                If tcount = _maxQueryReturnFilter Or dsi = asset_list_ds.Tables(0).Rows.Count - 1 Then
                    Dim req As XmlDocument = buildInterfaceReqXML("belmemex_interface", procName, argnames.ToArray(GetType(String)), argvalues.ToArray(GetType(String)))
                    buildNode(req, procName & "_req", "data", select_as_ds.GetXml())
                    Try
                        ' tcount is reset before the call, so the next batch counts from zero
                        ' again.
                        tcount = 0
                        Dim ret, value, retval As Object

                        If _connectToken.isWebServices Then
                            'Call Web Services Interface
                            ret = _ISOAP.runSoapInterface("getAssetMsgListByAsList", req, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                        Else
                            'PDS or SOAP object: result depends on whether PDS sets value by reference or simply returns it
                            retval = _PDS.getAssetMsgListByAsList(req)
                            If IsNothing(retval) Then
                                'Return value set/changed by method in PDS object
                                value = req
                            Else
                                'Return value returned by method in PDS object
                                value = CType(retval, XmlDocument)
                            End If
                            ret = value.InnerXml
                        End If
                        checkForWebServicesReturnValues(ret)
                        checkReturnStatus(ret)
                        ' Each batch reply replaces asset_on_segment, and only rows merged into
                        ' rows_queryds are kept across batches.
                        asset_on_segment = buildReturnDataset(ret)
                        ' Display times are added only when a timezone object is set on this
                        ' instance. Without one, rows keep their stored times only.
                        If Not Me._pdoTimezone Is Nothing Then
                            addDisplayTimes(asset_on_segment, Me._pdoTimezone)
                        End If

                        ' Only a valid reply is decoded and merged. The data_value column of the
                        ' q_belmemex_as_msg_list_by_asset_list table is decoded first, so merged
                        ' rows already hold decoded text.
                        If isValidDataset(asset_on_segment) Then
                            unicodeDecodeDataColumn(asset_on_segment, "data_value", "q_belmemex_as_msg_list_by_asset_list")
                            rows_queryds.Merge(asset_on_segment)
                            ' The reply table is emptied after its rows have been merged into the
                            ' result.
                            asset_on_segment.Tables(0).Clear()
                        End If
                        ' The batch buffer is emptied whether or not the reply was valid, so UUIDs
                        ' from one batch are never sent again with the next.
                        select_as_ds.Tables(0).Clear()
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next

            ' The merged rows from all batches are translated once, here, rather than once per
            ' batch.
            Return MultiLang.TranslateDataset(rows_queryds)

        End Function

        ''' <summary>
        ''' Returns the asset message list with segment details for one asset through getList, which
        ''' also receives row_count by reference.
        ''' </summary>
        Public Function getAsMsgListWithSgInfoByAs(Optional ByVal asset_org_site As String = "", Optional ByRef asset_UUID As String = "", Optional ByVal org_agent_site As String = "", Optional ByRef agent_uuid As String = "", Optional ByVal msg_type_id As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal installed_only As String = "", Optional ByVal rstat_type_code As String = "", Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "org_agent_site", "agent_uuid", "msg_type_id", "min_gmt_created", "max_gmt_created", "installed_only", "rstat_type_code"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, "", agent_uuid, msg_type_id, min_gmt_created, max_gmt_created, 0, rstat_type_code}

                Return getList("getAsMsgListWithSgInfoByAs", argnames, argvalues, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the asset message list with segment details for one segment through getList.
        ''' </summary>
        Public Function getAsMsgListWithSgInfoBySg(Optional ByVal org_agent_site As String = "", Optional ByRef agent_uuid As String = "", Optional ByVal segment_site As String = "", Optional ByRef segment_uuid As String = "", Optional ByVal msg_type_id As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal installed_only As String = "", Optional ByVal rstat_type_code As String = "", Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "org_agent_site", "agent_uuid", "segment_site", "segment_uuid", "msg_type_id", "min_gmt_created", "max_gmt_created", "installed_only", "rstat_type_code"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", agent_uuid, segment_site, segment_uuid, msg_type_id, min_gmt_created, max_gmt_created, 0, rstat_type_code}

                Return getList("getAsMsgListWithSgInfoBySg", argnames, argvalues, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the assets linked to a segment within an installed time range through getList,
        ''' with row_count passed on by reference.
        ''' </summary>
        Public Function getAssetBySgList(Optional ByVal segment_site As String = "", Optional ByRef segment_uuid As String = "", Optional ByVal min_gmt_installed As String = "", Optional ByVal max_gmt_installed As String = "", Optional ByVal installed_only As String = "", Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "segment_site", "segment_uuid", "min_gmt_installed", "max_gmt_installed", "installed_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, segment_uuid, min_gmt_installed, max_gmt_installed, 0}
                Return getList("getAssetBySgList", argnames, argvalues, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the segments linked to an asset through getList.
        ''' </summary>
        Public Function getSegmentByAsList(Optional ByVal site_code As String = "", Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, "", asset_UUID}

                Return getList("getSegmentByAsList", argnames, argvalues, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns asset-on-segment rows for a segment or an asset through getList.
        ''' </summary>
        Public Function getAssetOnSegmentTableList(Optional ByVal segment_site As String = "", Optional ByVal segment_uuid As String = "", Optional ByVal asset_uuid As String = "", Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "segment_site", "segment_uuid", "asset_uuid"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, segment_uuid, asset_uuid, 0}

                Return getList("getAssetOnSegmentTableList", argnames, argvalues, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Removes the asset-segment links listed in the first table of the given dataset through
        ''' removeFromDB, and returns True when nothing needed removing or the removal reported
        ''' success.
        ''' </summary>
        Public Function removeAssetOnSegment(ByVal asset_on_segment_dataset As DataSet) As Boolean
            Dim tret As Boolean = False
            Try
                ' An empty table counts as success without any back end call.
                If asset_on_segment_dataset.Tables(0).Rows.Count > 0 Then
                    tret = removeFromDB("removeAssetOnSegment", asset_on_segment_dataset)
                Else
                    tret = True
                End If
            Catch exx As Exception
                ' Errors are reported through Debug.DisplayError with a fixed code and turned into
                ' a False result rather than thrown, unlike most methods here.
                Debug.DisplayError(exx, "Error pdo 6099")
                tret = False
            End Try
            Return tret
        End Function

        ''' <summary>
        ''' Works like getAssetMsgListByAsList, but sends the getAssetLastMsgListByAsList procedure
        ''' and handles the message body in its own way. Replies are read from the sp_as_last_msgs
        ''' table.
        ''' </summary>
        Public Function getAssetLastMsgListByAsList(ByVal is_multiple_assets As Boolean, Optional ByVal asset_org_site As String = "", Optional ByRef asset_UUID As String = "", Optional ByRef asset_list_dataset As DataSet = Nothing, Optional ByVal msg_type_id As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal is_show_body As Boolean = False, Optional ByVal ui_multiselection_dataset As DataSet = Nothing) As DataSet
            Dim asset_list_ds, select_as_ds, rows_queryds As New DataSet
            Dim procName As String = "getAssetLastMsgListByAsList"
            Dim asset_temp_ds As ArrayList = New ArrayList()
            Dim asset_list_array As ArrayList = New ArrayList()

            Dim asset_filter As String = ""
            ' ASCII decoding is used to turn the byte array message bodies in the reply into
            ' strings.
            Dim encoder As New System.Text.ASCIIEncoding()
            Dim asset_last_msg_ds As New DataSet()

            Dim argnames As New ArrayList(New String() {"sConnectToken", "msg_type_id", "min_gmt_created", "max_gmt_created", "bShowMsg"})
            Dim argvalues As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString(), msg_type_id, min_gmt_created, max_gmt_created, is_show_body})


            If is_multiple_assets = True Then
                asset_list_ds = asset_list_dataset.Copy()
                For i As Int16 = 0 To asset_list_ds.Tables(0).Columns.Count - 1
                    If ((asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_org_site") And (asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_UUID")) Then
                        asset_list_ds.Tables(0).Columns.Remove(asset_list_dataset.Tables(0).Columns(i).ColumnName)
                    End If
                Next
            Else
                asset_list_ds = ui_multiselection_dataset
                asset_list_ds.Tables(0).Clear()
                Dim newrow As DataRow = asset_list_ds.Tables(0).NewRow()
                newrow("asset_org_site") = ""
                newrow("asset_UUID") = asset_UUID
                asset_list_ds.Tables(0).Rows.Add(newrow)
            End If

            select_as_ds = asset_list_ds.Clone

            Dim tcount As Integer = 0
            For dsi As Long = 0 To asset_list_ds.Tables(0).Rows.Count - 1
                tcount += 1
                Dim newrow As DataRow = select_as_ds.Tables(0).NewRow()
                ' Batch rows here carry an empty asset_org_site next to the UUID, so only the UUID
                ' identifies each asset in the request.
                newrow("asset_org_site") = ""
                newrow("asset_UUID") = asset_list_ds.Tables(0).Rows(dsi).Item("asset_UUID").ToString
                select_as_ds.Tables(0).Rows.Add(newrow)

                ' The batching rule is the same as in getAssetMsgListByAsList, sending at each
                ' _maxQueryReturnFilter rows and at the last asset.
                If tcount = _maxQueryReturnFilter Or dsi = asset_list_ds.Tables(0).Rows.Count - 1 Then
                    Dim req As XmlDocument = _
                        buildInterfaceReqXML("belmemex_interface", procName, argnames.ToArray(GetType(String)), argvalues.ToArray(GetType(String)))
                    buildNode(req, procName & "_req", "data", select_as_ds.GetXml())
                    Try
                        tcount = 0
                        Dim ret, value, retval As Object

                        If _connectToken.isWebServices Then
                            'Call Web Services Interface
                            ret = _ISOAP.runSoapInterface("getAssetLastMsgListByAsList", req, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                        Else
                            'PDS or SOAP object: result depends on whether PDS sets value by reference or simply returns it
                            retval = _PDS.getAssetLastMsgListByAsList(req)
                            If IsNothing(retval) Then
                                'Return value set/changed by method in PDS object
                                value = req
                            Else
                                'Return value returned by method in PDS object
                                value = CType(retval, XmlDocument)
                            End If
                            ret = value.InnerXml
                        End If
                        checkForWebServicesReturnValues(ret)
                        checkReturnStatus(ret)
                        asset_last_msg_ds = buildReturnDataset(ret)
                        If Not Me._pdoTimezone Is Nothing Then
                            addDisplayTimes(asset_last_msg_ds, Me._pdoTimezone)
                        End If

                        If isValidDataset(asset_last_msg_ds) Then
                            ' The column swap only runs when the reply has a data_value column.
                            ' Replies without a message body are merged as they come.
                            If asset_last_msg_ds.Tables("sp_as_last_msgs").Columns.Contains("data_value") Then
                                ' A string column is added next to the byte column, each row's
                                ' bytes are decoded into it, and then the byte column is removed.
                                ' A byte column's type cannot hold the decoded text.
                                asset_last_msg_ds.Tables("sp_as_last_msgs").Columns.Add("data_value_tmp")
                                For Each trow As DataRow In asset_last_msg_ds.Tables("sp_as_last_msgs").Rows
                                    trow("data_value_tmp") = encoder.GetString(CType(trow("data_value"), Byte()))
                                Next
                                asset_last_msg_ds.Tables("sp_as_last_msgs").Columns.Remove("data_value")
                                ' Renaming the new column to data_value keeps the column name
                                ' callers read while changing its type to text.
                                asset_last_msg_ds.Tables("sp_as_last_msgs").Columns("data_value_tmp").ColumnName = "data_value"
                                ' AcceptChanges commits the column swap and the row edits, so
                                ' merged rows are not left marked as modified.
                                asset_last_msg_ds.AcceptChanges()
                            End If
                            ' Each batch's decoded rows are added to rows_queryds, which builds up
                            ' the result across all batches.
                            rows_queryds.Merge(asset_last_msg_ds)
                            asset_last_msg_ds.Tables(0).Clear()
                        End If
                        select_as_ds.Tables(0).Clear()
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next

            ' An empty asset list sends no request and returns an empty translated DataSet.
            Return MultiLang.TranslateDataset(rows_queryds)

        End Function

        ''' <summary>
        ''' Returns the first cell of the first row from the getSegmentCount reply as an Integer.
        ''' </summary>
        Public Function getSegmentCount(ByVal segment_site As String, ByVal segment_uuid As String, Optional ByVal count_only As Boolean = False) As Integer
            Dim argnames() As String = {"sConnectToken", "segment_site", "segment_uuid", "count_only"}
            Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_site, segment_uuid, convertCountOnly(count_only)}

            ' row_count holds "-1" until the reply is read. It is also passed to
            ' processGetObjectRequest, and then replaced by the reply's first cell.
            Dim row_count As String = -1
            Try
                ' This takes the first cell of the first row of the first table, so the reply must
                ' contain at least one row.
                row_count = processGetObjectRequest("getSegmentCount", argnames, argvalues, row_count).Tables(0).Rows(0)(0)
            Catch ex As Exception
                Throw ex
            End Try
            Return row_count
        End Function

        ''' <summary>
        ''' Gets a site count by calling getSitesList with its count flag set and reading the count
        ''' back through site_count.
        ''' </summary>
        Public Function getSiteCount(ByVal site_code As String) As Integer
            Dim site_count As String = ""
            getSitesList(site_code, True, site_count)

            ' site_count is a String converted to Integer on return, so getSitesList must have set
            ' it to a numeric value; the empty starting string would not convert.
            Return site_count
        End Function

        ''' <summary>
        ''' Returns asset types through getList. Any exception is swallowed, and the function then
        ''' returns the Nothing set on its first line.
        ''' </summary>
        Public Function getBelmeMexAssetTypesList(Optional ByVal belmemex_as_class_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getBelmeMexAssetTypesList = Nothing
            Try
                'Setup standard request
                Dim argnames() As String = {"sConnectToken", "belmemex_as_class_id", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_class_id, convertCountOnly(count_only)}

                ' row_count is passed by reference so getList can report a count back to the
                ' caller.
                getBelmeMexAssetTypesList = getList("getBelmeMexAssetTypesList", argnames, argvalues, row_count)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Looks up asset type details by type id, using the same procedure as the list call.
        ''' </summary>
        Public Function getBelmeMexAssetTypesInfo(ByVal belmemex_as_type_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getBelmeMexAssetTypesInfo = Nothing
            Try
                'Setup standard request
                Dim argnames() As String = {"sConnectToken", "belmemex_as_type_id", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id, convertCountOnly(count_only)}

                ' This sends the getBelmeMexAssetTypesList procedure with belmemex_as_type_id as the
                ' filter. On any error it returns Nothing.
                getBelmeMexAssetTypesInfo = getList("getBelmeMexAssetTypesList", argnames, argvalues, row_count)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' This overload identifies the asset type by database site, database id and type code
        ''' instead of a type id.
        ''' </summary>
        Public Function getBelmeMexAssetTypesInfo(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getBelmeMexAssetTypesInfo = Nothing
            Try
                'Setup standard request
                Dim argnames() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

                ' This sends the same procedure as getBelmeMexAssetTypesList, filtered by database
                ' site, id and type code. On any error it returns Nothing.
                getBelmeMexAssetTypesInfo = getList("getBelmeMexAssetTypesList", argnames, argvalues, row_count)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Returns asset group details for a database site, database id and type code through
        ''' getList. Unlike the asset type lookups, it passes exceptions on to the caller.
        ''' </summary>
        Public Function getBelmeMexGroupInfoList(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                'Setup standard request
                Dim argnames() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

                ' count_only reaches the back end in the same converted form used by the other
                ' count-aware calls here.
                Return getList("getBelmeMexGroupInfoList", argnames, argvalues, row_count)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
