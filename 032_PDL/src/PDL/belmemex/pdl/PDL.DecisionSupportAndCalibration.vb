' Wraps data requests for schedules, test events, models, user test setups, asset assignments and
' calibration values as part of the PDL class. The simpler list methods pair an array of parameter
' names with a same-length array of values, the connection string first, and hand them to getList.
' The assignment and calibration methods build the request XML themselves, send it through _ISOAP
' when the connection token reports web services and otherwise to _PDS, then check the reply,
' build a DataSet and translate it with MultiLang. Calibration data_value is encoded on insert and
' decoded on the detailed read, so those two methods must stay paired.
Imports System.Xml
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region "Get Functions"
    ''' <summary>
    ''' Lists schedule summaries in a scheduled-time window; count_only and structure_only go
    ''' through convertCountOnly, and row_count and data_definition_dataset are passed on by
    ''' reference to getList.
    ''' </summary>
    Public Function getAsScheduleSummaryList(Optional ByVal site_code As String = "", Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByVal min_gmt_scheduled As String = "", Optional ByVal max_gmt_scheduled As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing, Optional ByVal structure_only As Boolean = False) As DataSet
        Try
            ' Names and values are matched by position, so a new parameter has to go in at the
            ' same index in both arrays.
            Dim parm_names() As String = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "min_gmt_scheduled", "max_gmt_scheduled", "count_only", "structure_only"} ' structure_only is a bandaid fix for now, we need it but its not defined in the SP and we don't want to break anythingsa
            Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, site_code, "", asset_UUID, min_gmt_scheduled, max_gmt_scheduled, convertCountOnly(count_only), convertCountOnly(structure_only)}
            Return Me.getList("getAsScheduleSummaryList", parm_names, parm_values, row_count, data_definition_dataset, "")
        Catch ex As Exception
            ' Any failure is rethrown to the caller rather than turned into an empty result.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same request shape as getAsScheduleSummaryList, but it filters on a creation-time window and
    ''' asks for the schedule name list.
    ''' </summary>
    Public Function getAsScheduleNameList(Optional ByVal site_code As String = "", Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing, Optional ByVal structure_only As Boolean = False) As DataSet
        Try
            Dim parm_names() As String = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "min_gmt_created", "max_gmt_created", "count_only", "structure_only"} ' structure_only is a bandaid fix for now, we need it but its not defined in the SP and we don't want to break anythingsa
            Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, site_code, "", asset_UUID, min_gmt_created, max_gmt_created, convertCountOnly(count_only), convertCountOnly(structure_only)}
            Return Me.getList("getAsScheduleNameList", parm_names, parm_values, row_count, data_definition_dataset, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' installed_only and baseline_only sit directly in a String array, so they go out as their
    ''' Boolean string form rather than through convertCountOnly; rstat_type_code defaults to "1".
    ''' </summary>
    Public Function getAsTestEventListWithSgInfoByAs(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal test_type_id As String = "", Optional ByVal org_agent_site As String = "", Optional ByRef agent_uuid As String = "", Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal installed_only As Boolean = False, Optional ByVal baseline_only As Boolean = False, Optional ByRef rstat_type_code As String = "1", Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parm_names() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "test_type_id", "org_agent_site", "agent_uuid", "min_gmt_event", "max_gmt_event", "installed_only", "baseline_only", "rstat_type_code"}
            Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, test_type_id, "", agent_uuid, min_gmt_event, max_gmt_event, installed_only, baseline_only, rstat_type_code}
            Return Me.getList("getAsTestEventListWithSgInfoByAs", parm_names, parm_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Segment-keyed variant whose parameter list also carries row_count as a value, besides
    ''' passing it by reference to getList.
    ''' </summary>
    Public Function getAsTestEventListWithSgInfoBySg(ByVal segment_uuid As String, Optional ByVal test_type_id As String = "", Optional ByVal org_agent_site As String = "", Optional ByRef agent_uuid As String = "", Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal installed_only As Boolean = False, Optional ByVal baseline_only As Boolean = False, Optional ByRef rstat_type_code As String = "1", Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parm_names() As String = {"sConnectToken", "segment_uuid", "test_type_id", "org_agent_site", "agent_uuid", "min_gmt_event", "max_gmt_event", "installed_only", "baseline_only", "rstat_type_code", "row_count"}
            Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, test_type_id, "", agent_uuid, min_gmt_event, max_gmt_event, installed_only, baseline_only, rstat_type_code, row_count}
            Return Me.getList("getAsTestEventListWithSgInfoByAs", parm_names, parm_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Unlike the other get methods, any exception yields Nothing instead of being rethrown, so
    ''' callers must test for Nothing.
    ''' </summary>
    Public Function getAssetListByModel(ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, Optional ByVal site_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parm_names() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "site_id", "count_only"}
            Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, model_db_site, model_db_id, model_id, site_id, convertCountOnly(count_only)}
            Return Me.getList("getAssetListByModel", parm_names, parm_values, row_count, Nothing, "")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Edit Functions"
    ''' <summary>
    ''' Saves edited user test setup tables one by one and reports True only if no step threw.
    ''' </summary>
    Public Function editUserTS(ByRef user_test_setup_dataset As DataSet, ByVal selected_site As String) As Boolean
        Dim success As Boolean = False
        Dim ds_changes_diff_from_original As DataSet = user_test_setup_dataset.GetChanges(DataRowState.Modified)
        Try
            Dim ds_changes As DataSet
            Dim fn As String
            ' Tables are processed in this fixed order, and each one is sent with its own update_
            ' query name, for example "update_ts_user_probe".
            For Each dt_name As String In {"ts_user_global", "ts_user_global_num_data", "ts_user_probe", "ts_user_test_location"}
                fn = "update_" & dt_name
                Dim dt As DataTable = user_test_setup_dataset.Tables(dt_name)
                ds_changes = General.copyTableChangesToNewDataset(dt, fn)
                ' A table whose copy produced no tables is skipped, so unchanged tables cause no
                ' database call.
                If ds_changes.Tables.Count > 0 Then
                    updateDB(fn, ds_changes, True, True, selected_site, True)
                End If
            Next
            success = True
        Catch ex As Exception
            ' If a later table fails, updates already sent for earlier tables are not undone here;
            ' the caller only sees False.
            success = False
        End Try
        Return success
    End Function
#End Region

#Region "Delete Functions"
    ''' <summary>
    ''' Delegates to removeFromDB with the removeModel query; any exception becomes False.
    ''' </summary>
    Public Function removeModel(ByRef model_dataset As DataSet) As Boolean
        Try
            Return Me.removeFromDB("removeModel", model_dataset)
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as removeModel, using the removeUserTS query and assigning the result to the
    ''' function name.
    ''' </summary>
    Public Function removeUserTS(ByRef user_ts_dataset As DataSet) As Boolean
        Try
            removeUserTS = Me.removeFromDB("removeUserTS", user_ts_dataset)
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Decision Support Functions"
    'this function will return a dataset based off the parameters of what was passed in; scope may need to be expanded later on.
    'created to get the prologue to open faster.. all assignment info is retured in one call, instead of looping through each asset with in the dataset and running a getAssignmentInfo
    Public Function getAssetAssignmentSummaryList(ByRef asset_list_dataset As DataSet) As DataSet
        Dim site_assigment_ds As DataSet = New DataSet
        Dim asset_assigment_ds As DataSet = New DataSet
        Dim complete_ds As DataSet = New DataSet
        Dim query_name As String = "getAssetAssignmentSummaryList"
        'populates a dataset that is used to show the images on the treeview for the assets
        Dim dr As DataRow
        Dim name_display_col As String = "user_display_name"
        Dim warningstatus_field_name As String = "warning_assignment_index"

        ' Only the connection string travels as a named parameter; the asset keys go in the
        ' request's data node instead.
        Dim parm_names As New ArrayList(New String() {"sConnectToken"})
        Dim parm_values As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString})

        Dim row_count As Int32
        Dim i As Int16
        Dim x As Long
        Dim inner_xml As String
        Dim tmp_ds As DataSet

        'get the list of assets that we need
        site_assigment_ds = asset_list_dataset.Copy
        ' Column names are read by index from the untouched original, so removing columns from the
        ' copy does not shift the indices being walked; only asset_org_site and asset_uuid
        ' survive.
        For i = 0 To site_assigment_ds.Tables(0).Columns.Count - 1
            If asset_list_dataset.Tables(0).Columns(i).ColumnName.ToLower <> "asset_org_site" And asset_list_dataset.Tables(0).Columns(i).ColumnName.ToLower <> "asset_uuid" Then
                site_assigment_ds.Tables(0).Columns.Remove(asset_list_dataset.Tables(0).Columns(i).ColumnName)
            End If
        Next i
        ' Clone copies the two-column schema without rows, giving an empty table that is reused as
        ' the outgoing batch.
        asset_assigment_ds = site_assigment_ds.Clone

        If site_assigment_ds.Tables(0).Rows.Count > 0 Then
            ' Rows are sent in batches: with 250 assets and _maxQueryReturnFilter at 100, requests
            ' go out after rows 100, 200 and 250.
            For x = 0 To site_assigment_ds.Tables(0).Rows.Count - 1
                row_count = row_count + 1
                dr = asset_assigment_ds.Tables(0).NewRow
                dr("asset_org_site") = site_assigment_ds.Tables(0).Rows(x).Item("asset_org_site")
                dr("asset_UUID") = site_assigment_ds.Tables(0).Rows(x).Item("asset_UUID").ToString
                asset_assigment_ds.Tables(0).Rows.Add(dr)
                ' The last row always flushes whatever is left, so a final partial batch is never
                ' dropped.
                If row_count = _maxQueryReturnFilter Or x = site_assigment_ds.Tables(0).Rows.Count - 1 Then
                    Dim xml_request As XmlDocument = buildInterfaceReqXML("belmemex_interface", query_name, CType(parm_names.ToArray(GetType(String)), String()), CType(parm_values.ToArray(GetType(String)), String()))
                    ' The current batch is serialized with GetXml and attached under the data node
                    ' of the request.
                    buildNode(xml_request, query_name & "_req", "data", asset_assigment_ds.GetXml)
                    Try
                        ' The counter restarts before the call so the next batch counts from zero
                        ' again.
                        row_count = 0
                        If _connectToken.isWebServices Then
                            inner_xml = _ISOAP.runSoapInterface("getAssetAssignmentSummaryList", xml_request, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                        Else
                            inner_xml = _PDS.getAssetAssignmentSummaryList(xml_request).InnerXml
                        End If
                        ' Both checks run on the raw reply before any DataSet is built from it.
                        checkForWebServicesReturnValues(inner_xml)
                        checkReturnStatus(inner_xml)
                        tmp_ds = buildReturnDataset(inner_xml, Nothing)
                        If General.isValidDataset(tmp_ds) Then
                            ' Each batch's reply is merged, so complete_ds ends up holding the
                            ' rows of all batches.
                            complete_ds.Merge(tmp_ds) 'add rows to the dataset which we will run the finishing touches on
                            tmp_ds.Tables(0).Clear()
                        End If
                        ' The batch rows are cleared even when no valid dataset comes back, so
                        ' they are not sent again with the next batch.
                        asset_assigment_ds.Tables(0).Clear() 'clear out the current assignment dataset
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next x
        Else
            ' With no input rows, one request is still sent with an empty data node, and its reply
            ' becomes the whole result.
            Dim xml_request As XmlDocument = buildInterfaceReqXML("belmemex_interface", query_name, CType(parm_names.ToArray(GetType(String)), String()), CType(parm_values.ToArray(GetType(String)), String()))
            buildNode(xml_request, query_name & "_req", "data", asset_assigment_ds.GetXml)
            Try
                If _connectToken.isWebServices Then
                    inner_xml = _ISOAP.runSoapInterface("getAssetAssignmentSummaryList", xml_request, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    inner_xml = _PDS.getAssetAssignmentSummaryList(xml_request).InnerXml
                End If
                checkForWebServicesReturnValues(inner_xml)
                checkReturnStatus(inner_xml)
                ' Here the reply replaces complete_ds rather than being merged into it.
                complete_ds = buildReturnDataset(inner_xml, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End If


        'add the new column
        If Not complete_ds.Tables(0).Columns.Contains(warningstatus_field_name) Then
            ' The status column is added without a type, so values assigned below are stored as
            ' strings.
            complete_ds.Tables(0).Columns.Add(warningstatus_field_name)
            complete_ds.AcceptChanges()
        End If

        'do this last!
        If Not complete_ds.Tables(0).Columns.Contains(name_display_col) Then
            complete_ds.Tables(0).Columns.Add(name_display_col)
            complete_ds.AcceptChanges()
        End If

        'update the warning assignment status, name to display, etc..
        For x = 0 To complete_ds.Tables(0).Rows.Count - 1
            ' Each row has its own handler, so a bad row keeps whatever values were set before the
            ' error and the loop goes on.
            Try
                With complete_ds.Tables(0).Rows(x)
                    Dim is_site = False
                    Dim is_asset = False
                    ' A null lc_model_created is written back as 0 so the comparison below does
                    ' not meet DBNull.
                    If .Item("lc_model_created") Is System.DBNull.Value Then .Item("lc_model_created") = 0
                    ' Warning codes: on-screen model gives 2, non-empty model_name gives 3,
                    ' template with local_aa 0 gives 1, every other case gives 0.
                    If .Item("lc_model_created") = 1 Then
                        'asset is a on screen model
                        .Item(warningstatus_field_name) = 2
                    Else
                        'check if the license is for a custom asset
                        If Not .Item("model_name") Is System.DBNull.Value Then
                            If .Item("model_name") <> "" Then
                                .Item(warningstatus_field_name) = 3
                                is_asset = True
                            End If
                        End If
                        ' template_name is only looked at when the row was not already marked as
                        ' an asset by model_name.
                        If Not is_asset Then
                            If Not .Item("template_name") Is System.DBNull.Value Then
                                If .Item("template_name") <> "" Then
                                    is_site = True
                                End If
                            End If
                        End If
                        'check if the assignment applies to a template
                        If is_site Then
                            'this is a local asset based only off the template
                            If .Item("local_aa") = 0 Then
                                .Item(warningstatus_field_name) = 1 'add a local asset warming icon
                            Else
                                .Item(warningstatus_field_name) = 0
                            End If
                        Else
                            If Not is_asset Then
                                .Item(warningstatus_field_name) = 0
                            End If
                        End If
                    End If

                    ' template_name wins over model_name for the display name; both null gives an
                    ' empty string.
                    If .Item("template_name") Is System.DBNull.Value And .Item("model_name") Is System.DBNull.Value Then
                        .Item(name_display_col) = ""
                    Else
                        If .Item("template_name") Is System.DBNull.Value Then
                            .Item(name_display_col) = .Item("model_name")
                        Else
                            .Item(name_display_col) = .Item("template_name")
                        End If
                    End If
                End With
            Catch ex As Exception
                'ignore any errors trying to update the ds
            End Try
        Next x

        ' The helper columns are dropped once the derived columns are filled, so callers only see
        ' the results.
        If complete_ds.Tables(0).Columns.Contains("model_id") Then
            complete_ds.Tables(0).Columns.Remove("model_id")
            complete_ds.AcceptChanges()
        End If

        If complete_ds.Tables(0).Columns.Contains("model_name") Then
            complete_ds.Tables(0).Columns.Remove("model_name")
            complete_ds.AcceptChanges()
        End If

        If complete_ds.Tables(0).Columns.Contains("template_name") Then
            complete_ds.Tables(0).Columns.Remove("template_name")
            complete_ds.AcceptChanges()
        End If

        ' The finished dataset is translated before return, like the calibration results below.
        Return MultiLang.TranslateDataset(complete_ds)
    End Function
    ''' <summary>
    ''' Requests the calibration list with structure_only set, so the caller gets the table layout
    ''' to fill in.
    ''' </summary>
    Public Function getCalibrationValuesTemplate(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim ds As New DataSet
        Dim parm_names() As String = {"sConnectToken", "count_only", "structure_only"}
        ' The literal 1 for structure_only is converted to the string "1" on entry to the String
        ' array.
        Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only), 1}
        Dim data_value_type As Type = "".GetType
        Dim query_name As String = "getCalibrationValuesList"
        Try
            Dim x_doc As New XmlDocument
            Dim return_doc As String
            x_doc = buildInterfaceReqXML("belmemex_interface", query_name, parm_names, parm_values)

            If _connectToken.isWebServices Then
                return_doc = _ISOAP.runSoapInterface("getCalibrationValuesList", x_doc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_doc = _PDS.getCalibrationValuesList(x_doc).InnerXml
            End If
            checkForWebServicesReturnValues(return_doc)
            checkReturnStatus(return_doc)
            ' Merging into an empty DataSet copies the built reply into ds.
            ds.Merge(buildReturnDataset(return_doc, Nothing))
            'dirty workaround since webservices returns 'data_value' as a string type
            ds.Tables("q_belmemex_cal_val_list").Columns.Remove("data_value")
            ' Removing and re-adding data_value gives it the String type and moves it to the last
            ' column position; any values it held are lost.
            ds.Tables("q_belmemex_cal_val_list").Columns.Add("data_value", data_value_type)

            ' The table name q_belmemex_cal_val_list must be present in the reply, or the column
            ' lines above throw.
            Return MultiLang.TranslateDataset(ds)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists calibration records for a tester without their values, since show_data_value is sent
    ''' as 0.
    ''' </summary>
    Public Function getCalibrationValuesList(Optional ByVal tester_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef limit_results As Integer = 0, Optional ByRef row_count As String = "") As DataSet
        Dim new_ds As New DataSet
        Dim parm_names() As String = {"sConnectToken", "tester_id", "count_only", "limit_results", "show_data_value"}
        ' limit_results is an Integer placed in the String array, so it goes out as its decimal
        ' text.
        Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, tester_id, convertCountOnly(count_only), limit_results, 0}
        Dim query_name As String = "getCalibrationValuesList"
        Try
            Dim x_doc As New XmlDocument
            Dim return_doc As String
            x_doc = buildInterfaceReqXML("belmemex_interface", query_name, parm_names, parm_values)

            If _connectToken.isWebServices Then
                return_doc = _ISOAP.runSoapInterface("getCalibrationValuesList", x_doc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_doc = _PDS.getCalibrationValuesList(x_doc).InnerXml
            End If
            checkForWebServicesReturnValues(return_doc)
            checkReturnStatus(return_doc)
            new_ds.Merge(buildReturnDataset(return_doc, Nothing))

            Return MultiLang.TranslateDataset(new_ds)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the calibration values for one tester and date with show_data_value set to 1, so
    ''' data_value is included.
    ''' </summary>
    Public Function getCalibrationValues(ByVal tester_id As String, Optional ByVal date_calibrated As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim new_ds As New DataSet
        Dim parm_names() As String = {"sConnectToken", "tester_id", "date_calibrated", "count_only", "show_data_value"}
        Dim parm_values() As String = {_connectToken.GetSqlAuthenticationConnectionString, tester_id, date_calibrated, convertCountOnly(count_only), 1}
        Dim query_name As String = "getCalibrationValuesList"
        Try
            Dim x_doc As New XmlDocument
            Dim return_doc As String
            x_doc = buildInterfaceReqXML("belmemex_interface", query_name, parm_names, parm_values)

            If _connectToken.isWebServices Then
                return_doc = _ISOAP.runSoapInterface("getCalibrationValuesList", x_doc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                return_doc = _PDS.getCalibrationValuesList(x_doc).InnerXml
            End If
            checkForWebServicesReturnValues(return_doc)
            checkReturnStatus(return_doc)
            new_ds.Merge(buildReturnDataset(return_doc, Nothing))
            ' data_value is decoded here because createCalibrationValues encodes it before insert.
            unicodeDecodeDataColumn(new_ds, "data_value", "")
            Return MultiLang.TranslateDataset(new_ds)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserts only the rows added to incoming_dataset; return_keys_dataset is passed by reference
    ''' to insertIntoDB.
    ''' </summary>
    Public Function createCalibrationValues(ByRef incoming_dataset As DataSet, ByRef return_keys_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim success As Boolean = False
        Dim added_ds As DataSet = incoming_dataset.GetChanges(DataRowState.Added)
        'Added this check as opposed to adding in incoming_dataset.GetChanges(DataRowState.Added) after every datset call.
        If Not General.isValidDataset(added_ds) Then
            ' No added rows, or an invalid change set, returns False without touching the
            ' database.
            Return success
        End If
        Try
            ' The dataset and its first table are renamed to the names used by the insert query.
            added_ds.DataSetName = "insert_belmemex_calibration_values"
            added_ds.Tables(0).TableName = "belmemex_calibration_values"
            ' Encoding works on the GetChanges copy, so data_value in incoming_dataset keeps its
            ' original text.
            unicodeEncodeDataColumn(added_ds, "data_value", "")
            success = insertIntoDB("insert_belmemex_calibration_values", added_ds, return_keys_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            ' Any exception during encoding or insert is reported only as False.
            success = False
        End Try
        Return success
    End Function
#End Region

End Class
End Namespace
