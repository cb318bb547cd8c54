' Links assets to device models, reads and writes agent profiles and drive-on-segment rows, and
' wraps a set of list lookups for assets, segments, segment classes and install types, all as
' members of the PDL class. Reads go through getList, processGetObjectRequest or, for the
' dataset-driven lookups, an XML request sent either over SOAP or to _PDS depending on
' _connectToken.isWebServices. Writes go through insertIntoDB, updateDB and removeFromDB, usually
' after setting the DataSetName to the operation name. Every parameter list built here starts with
' the SQL authentication connection string from _connectToken as sConnectToken. The asset-model
' methods chain together: setAssetModelReferenceToAsset calls removeAssetModel before updating
' each asset, and both link methods finish by writing lc_aa_tmp_id and lc_aa_local_as back onto
' the asset row.
Imports System
Imports System.ComponentModel.Design
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports belmemex.util
Imports Util
Imports belmemex.secure

Namespace PDL.belmemex.pdl

    Partial Public Class PDL
        Implements ICloneable

        '''''''''''''''''''''''''''''''''
        'PRIVATE VARIABLE DECLARATIONS
        '''''''''''''''''''''''''''''''''

#Region "PDL::Private Vars and Constants"

        '******************************************************************************************************************************
        'VARIABLE DECLARATIONS
        '******************************************************************************************************************************
#End Region

        '''''''''''''''''''''''''''''''''''''''''
        'PUBLIC AND PRIVATE FUNCTIONAL REGION
        '''''''''''''''''''''''''''''''''''''''''

#Region "PDL::General"
        ''' <summary>
        ''' Points every asset row in asset_dataset at one device model, identified by
        ''' model_db_site, model_db_id and model_id. For each row it does three lookups (the asset,
        ''' any existing asset_model link, the model), then writes the link and finally the asset
        ''' itself. Returns True once all rows are processed; any failure is rethrown, so rows
        ''' handled before the failure stay written.
        ''' </summary>
        Public Function setAssetReferenceToModel(ByRef asset_dataset As DataSet, ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, ByVal selected_site As String) As Boolean
            Dim asset_model_dataset As New DataSet
            Dim device_asset_dataset As New DataSet
            Dim resulting_dataset As New DataSet
            Dim asset_model_dr As DataRow
            Dim asset_row As DataRow
            Dim r As Boolean = False
            Dim asset_org_site As String
            Dim asset_uuid As String
            Try
                ' Each row must carry asset_org_site and asset_UUID; a DBNull asset_org_site makes
                ' CStr throw and stops the loop.
                For Each asset_row In asset_dataset.Tables(0).Rows
                    asset_org_site = CStr(asset_row("asset_org_site"))
                    asset_uuid = asset_row("asset_UUID").ToString

                    'Get the device asset for checking against
                    device_asset_dataset = getAssetsList("", asset_uuid)

                    'Get the asset model row if it exists.
                    asset_model_dataset = getAssetModelList("", model_db_site, model_db_id, asset_uuid)

                    'Get the device model row
                    resulting_dataset = getModelList(model_db_site, model_db_id, model_id)

                    'Update matching asset_model row if it exists, otherwise create one.
                    asset_model_dataset.Tables(0).TableName = "asset_model"
                    ' An existing link is updated in place, using only the first row found;
                    ' otherwise a new row is built from the same table, so its columns match what
                    ' getAssetModelList returned. Both branches write identical values, so the
                    ' link ends up the same either way.
                    If asset_model_dataset.Tables(0).Rows.Count > 0 Then
                        asset_model_dr = asset_model_dataset.Tables(0).Rows(0)
                        asset_model_dr("asset_org_site") = asset_org_site
                        asset_model_dr("asset_UUID") = asset_uuid
                        asset_model_dr("model_db_site") = model_db_site
                        asset_model_dr("model_db_id") = model_db_id
                        asset_model_dr("model_id") = model_id
                        asset_model_dr("rstat_type_code") = 1
                        asset_model_dr("lc_IsPending") = 0
                        asset_model_dataset.DataSetName = "update_asset_model"
                        updateDB("update_asset_model", asset_model_dataset, True, True, selected_site, True)
                    Else
                        asset_model_dr = asset_model_dataset.Tables(0).NewRow
                        asset_model_dr("asset_org_site") = asset_org_site
                        asset_model_dr("asset_UUID") = asset_uuid
                        asset_model_dr("model_db_site") = model_db_site
                        asset_model_dr("model_db_id") = model_db_id
                        asset_model_dr("model_id") = model_id
                        asset_model_dr("rstat_type_code") = 1
                        asset_model_dr("lc_IsPending") = 0
                        asset_model_dataset.Tables(0).Rows.Add(asset_model_dr)
                        asset_model_dataset.DataSetName = "insert_asset_model"
                        r = insertIntoDB("insert_asset_model", asset_model_dataset, Nothing, "", "", True, 1, selected_site)
                    End If

                    ' Copies the model's lc_aa_tmp_id onto the asset and clears lc_aa_local_as to
                    ' 0, the reverse of the 1 written by setAssetModelReferenceToAsset. The asset
                    ' lookup must return a table named asset with a row, and the model lookup must
                    ' return a row; otherwise Rows(0) throws.
                    device_asset_dataset.Tables("asset").Rows(0)("lc_aa_tmp_id") = resulting_dataset.Tables(0).Rows(0).Item("lc_aa_tmp_id")
                    device_asset_dataset.Tables("asset").Rows(0)("lc_aa_local_as") = 0
                    ' copyTableChangesToNewDataset is given the asset table after the two edits
                    ' above, so the update is built from that edited table.
                    updateDB("update_asset", General.copyTableChangesToNewDataset(device_asset_dataset.Tables("asset"), "update_asset"), True, True, selected_site, True)
                Next
                ' Reached only if every row finished without an exception.
                r = True
            Catch ex As Exception
                Throw ex
            End Try
            Return r
        End Function
        ''' <summary>
        ''' Marks each asset listed in asset_model_dataset as locally assigned. It first deletes the
        ''' asset's model links through removeAssetModel, which by default keeps links whose
        ''' lc_model_created is "1". It then sets lc_aa_local_as to 1 and writes the asset back.
        ''' </summary>
        Public Function setAssetModelReferenceToAsset(ByRef asset_model_dataset As DataSet, ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, ByVal selected_site As String) As Boolean
            Dim device_asset_dataset As New DataSet
            Dim asset_row As DataRow
            Dim r As Boolean = False
            Dim asset_org_site As String
            Dim asset_uuid As String
            Dim asset_model_created As Boolean
            Try
                ' asset_model_created is reset on each pass, so a flag found on one asset cannot
                ' carry over to the next.
                For Each asset_row In asset_model_dataset.Tables(0).Rows
                    asset_model_created = False
                    asset_uuid = CStr(asset_row("asset_UUID"))
                    asset_org_site = CStr(asset_row("asset_org_site"))

                    'Get the device asset for checking against
                    device_asset_dataset = getAssetsList(asset_org_site, asset_uuid)
                    'Remove the existing asset models of the device
                    removeAssetModel(device_asset_dataset)

                    If device_asset_dataset.Tables(0).Rows.Count > 0 Then
                        ' A DBNull lc_model_created counts as not model-created. For example, with
                        ' lc_model_created = "1" only lc_aa_local_as changes, while a null or "0"
                        ' also gets lc_aa_tmp_id = 1.
                        If device_asset_dataset.Tables(0).Rows(0).Item("lc_model_created") IsNot DBNull.Value Then
                            If device_asset_dataset.Tables(0).Rows(0).Item("lc_model_created") = "1" Then
                                asset_model_created = True
                            End If
                        End If
                        If asset_model_created = False Then
                            device_asset_dataset.Tables("asset").Rows(0)("lc_aa_tmp_id") = 1 'Set to 1 if asset model is from "user assigned".
                        End If
                        ' Runs only when the lookup found the asset; an asset that was not found
                        ' is skipped.
                        device_asset_dataset.Tables("asset").Rows(0)("lc_aa_local_as") = 1
                        updateDB("update_asset", General.copyTableChangesToNewDataset(device_asset_dataset.Tables("asset"), "update_asset"), True, True, selected_site, True)
                    End If
                Next
                r = True
            Catch ex As Exception
                Throw ex
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Deletes the asset_model links for each row of asset_model_dataset, looked up by
        ''' asset_org_site and asset_UUID. The dataset passed in is only read for those two keys.
        ''' Returns True when all rows are processed and rethrows any failure.
        ''' </summary>
        Public Function removeAssetModel(ByRef asset_model_dataset As DataSet, Optional ByVal delete_model_created_assets As Boolean = False) As Boolean
            Dim resulting_dataset As New DataSet
            Dim asset_model_dr As DataRow
            Dim r As Boolean = False
            Dim model_created As Boolean
            Try
                For Each asset_model_dr In asset_model_dataset.Tables(0).Rows

                    'Get the row to be deleted (so we can edit it)
                    resulting_dataset = getAssetModelList(CStr(asset_model_dr("asset_org_site")), , , asset_model_dr("asset_UUID").ToString)
                    ' The looked-up dataset is renamed so removeFromDB receives it as the
                    ' delete_asset_model operation with an asset_model table.
                    resulting_dataset.Tables(0).TableName = "asset_model"
                    resulting_dataset.DataSetName = "delete_asset_model"

                    ' Decides per row whether to keep the links. With delete_model_created_assets
                    ' True the check is skipped and the delete always runs. Otherwise a first link
                    ' row with lc_model_created = "1" is kept.
                    model_created = False
                    If Not delete_model_created_assets Then
                        If resulting_dataset.Tables(0).Rows.Count > 0 Then
                            If resulting_dataset.Tables(0).Rows(0).Item("lc_model_created") IsNot DBNull.Value Then
                                If resulting_dataset.Tables(0).Rows(0).Item("lc_model_created") = "1" Then
                                    model_created = True
                                End If
                            End If
                        Else
                            ' No link rows found also sets model_created, so removeFromDB is not
                            ' called with an empty dataset for that asset.
                            model_created = True
                        End If
                    End If

                    ' The whole looked-up dataset goes to removeFromDB, so every link row returned
                    ' for the asset is deleted, not just the first one checked above.
                    If Not model_created Then
                        'Delete the model AA in the DB
                        removeFromDB("delete_asset_model", resulting_dataset)
                    End If

                Next

                r = True
            Catch ex As Exception
                Throw ex
            End Try

            Return r
        End Function

        ''' <summary>
        ''' Looks up asset models for the rows in asset_list_dataset, sent as XML in a data node of
        ''' the request. count_only is a string passed through CBool, so "0" and "1" work but a
        ''' non-numeric, non-boolean string throws before any call is made.
        ''' </summary>
        Public Function getAssetModelList(ByVal asset_list_dataset As DataSet _
                                  , Optional ByVal count_only As String = "0" _
                                  , Optional ByRef row_count As String = "") As DataSet

            Dim sql_param_names() As String = {"sConnectToken", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(CBool(count_only))}

            'Common code---------------------------------------------------------------------
            Dim r_xmldoc As XmlDocument
            Dim ws_method_name As String = "getAssetModelList"
            Dim errcode As String
            Dim returndataset As New DataSet 'a dataset object to hold the returning data

            'Make and decode the call------------------------------------------------------------
            Try
                r_xmldoc = New XmlDocument
                ' buildInterfaceReqXML replaces the XmlDocument created on the previous line, and
                ' buildNode then adds the dataset's XML under the getAssetModelList_req element.
                r_xmldoc = buildInterfaceReqXML("belmemex_interface", ws_method_name, sql_param_names, sql_param_values)
                buildNode(r_xmldoc, ws_method_name & "_req", "data", asset_list_dataset.GetXml())
                ' The same request document goes either to the SOAP interface or straight to _PDS;
                ' both paths yield a reply string that goes through the same checks.
                If _connectToken.isWebServices Then
                    errcode = _ISOAP.runSoapInterface("getAssetModelList", r_xmldoc, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    errcode = _PDS.getAssetModelList(r_xmldoc).InnerXml()
                End If
                ' Both checks run on the raw reply before it is turned into a dataset, so an error
                ' status stops here and is rethrown.
                checkForWebServicesReturnValues(errcode)
                checkReturnStatus(errcode)

                ' Merging into a fresh DataSet and translating through MultiLang gives the same
                ' result shape as the getList-based overload.
                returndataset.Merge(buildReturnDataset(errcode))
                Return MultiLang.TranslateDataset(returndataset)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Filter-based lookup of asset_model rows through getList, with count_only always sent as
        ''' 0 so full rows come back. Empty strings are sent for any filter the caller leaves out,
        ''' and row_count is passed on by reference to getList.
        ''' </summary>
        Public Function getAssetModelList(Optional ByVal asset_org_site As String = "" _
                                  , Optional ByVal model_db_site As String = "" _
                                  , Optional ByVal model_db_id As String = "" _
                                  , Optional ByVal asset_UUID As String = "" _
                                  , Optional ByRef row_count As String = "") As DataSet

            Dim r_dataset As New DataSet

            Dim sql_param_names() As String = {"sConnectToken", "asset_org_site", "model_db_site", "model_db_id", "asset_UUID", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", model_db_site, model_db_id, asset_UUID, CStr(0)}

            Try
                r_dataset = getList("getAssetModelList", sql_param_names, sql_param_values, row_count)
                Return MultiLang.TranslateDataset(r_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Batched form of the dataset-driven lookup. The input is split by
        ''' BelmemexDataset.ConvertDatasetToArray with 50 as its size argument, one request is sent
        ''' per resulting dataset, and each reply is merged into a single result before translation.
        ''' </summary>
        Public Function getAssetUserAA(ByVal asset_list_dataset As DataSet _
                                  , Optional ByVal count_only As Boolean = False _
                                  , Optional ByRef row_count As String = "") As DataSet

            Dim sql_param_names() As String = {"sConnectToken", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}

            'Common code---------------------------------------------------------------------
            Dim r_xmldoc As XmlDocument
            Dim ws_method_name As String = "getAssetUserAA"
            Dim errcode As String
            Dim returndataset As New DataSet           'a dataset object to hold the returning data

            'Make and decode the call------------------------------------------------------------
            Try
                Dim data_dataset As DataSet
                ' The same parameter arrays are reused for every batch; only the data node differs
                ' between requests.
                Dim collection_of_datasets() As DataSet = BelmemexDataset.ConvertDatasetToArray(asset_list_dataset, 50)
                For Each data_dataset In collection_of_datasets
                    r_xmldoc = New XmlDocument
                    r_xmldoc = buildInterfaceReqXML("belmemex_interface", ws_method_name, sql_param_names, sql_param_values)
                    buildNode(r_xmldoc, ws_method_name & "_req", "data", data_dataset.GetXml())
                    If _connectToken.isWebServices Then
                        errcode = _ISOAP.runSoapInterface("getAssetUserAA", r_xmldoc, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                    Else
                        errcode = _PDS.getAssetUserAA(r_xmldoc).InnerXml()
                    End If
                    checkForWebServicesReturnValues(errcode)
                    checkReturnStatus(errcode)

                    returndataset.Merge(buildReturnDataset(errcode))
                Next
            Catch ex As Exception
                ' Any failure in any batch returns Nothing rather than the replies merged so far,
                ' so callers must check for Nothing.
                Return Nothing
            End Try
            Return MultiLang.TranslateDataset(returndataset)
        End Function
        ''' <summary>
        ''' Name search over assets and segments; processGetObjectRequest is called with its
        ''' trailing optional argument left out. return_limit is sent as text, so the default 0 goes
        ''' out as "0".
        ''' </summary>
        Public Function getSiteAssetandSegmentByLikeName(ByVal name_to_search_for As String _
                                              , Optional ByVal segment_site As String = "" _
                                              , Optional ByVal return_limit As Integer = 0 _
                                              , Optional ByVal count_only As Boolean = False _
                                              , Optional ByRef row_count As String = "") As DataSet

            Dim sql_param_names() As String = {"sConnectToken", "segment_site", "name", "results_limit", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, name_to_search_for, CStr(return_limit), convertCountOnly(count_only)}
            Return processGetObjectRequest("getSiteAssetAndSegmentListUsingLike", sql_param_names, sql_param_values, row_count,)
        End Function
        ''' <summary>
        ''' Shares the getSiteAssetByLike query with getSiteAssetByLikeAssetName. This one filters
        ''' on lc_user_as_tag, while the other sends the search text as asset_name.
        ''' </summary>
        Public Function getSiteAssetByLikeUserAssetID(ByVal user_asset_id As String _
                                          , Optional ByVal segment_site As String = "" _
                                          , Optional ByVal return_limit As Integer = 0 _
                                          , Optional ByVal count_only As Boolean = False _
                                          , Optional ByRef row_count As String = "") As DataSet
            Try
                Dim sql_param_names() As String = {"sConnectToken", "segment_site", "lc_user_as_tag", "results_limit", "count_only"}
                Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, user_asset_id, CStr(return_limit), convertCountOnly(count_only)}
                Return (getList("getSiteAssetByLike", sql_param_names, sql_param_values, row_count))
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Same query as getSiteAssetByLikeUserAssetID, but the search text is sent under
        ''' asset_name.
        ''' </summary>
        Public Function getSiteAssetByLikeAssetName(ByVal asset_name As String _
                                          , Optional ByVal segment_site As String = "" _
                                          , Optional ByVal return_limit As Integer = 0 _
                                          , Optional ByVal count_only As Boolean = False _
                                          , Optional ByRef row_count As String = "") As DataSet
            Try
                Dim sql_param_names() As String = {"sConnectToken", "segment_site", "asset_name", "results_limit", "count_only"}
                Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, asset_name, CStr(return_limit), convertCountOnly(count_only)}
                Return (getList("getSiteAssetByLike", sql_param_names, sql_param_values, row_count))
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function getSiteSegmentByLikeSegmentName(ByVal segment_name As String _
                                          , Optional ByVal segment_site As String = "" _
                                          , Optional ByVal return_limit As Integer = 0 _
                                          , Optional ByVal count_only As Boolean = False _
                                          , Optional ByRef row_count As String = "") As DataSet
            Try
                ' segment_site is sent under the parameter name site_id here, unlike the asset
                ' searches above, which call it segment_site.
                Dim sql_param_names() As String = {"sConnectToken", "site_id", "segment_name", "results_limit", "count_only"}
                Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, segment_name, CStr(return_limit), convertCountOnly(count_only)}
                Return getList("getSiteSegmentByLikeSegmentName", sql_param_names, sql_param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' With the default empty segment_UUID the query runs with an empty filter value;
        ''' editDriveOnSegment relies on this call to find the rows currently stored.
        ''' </summary>
        Public Function getDriveOnSegment(Optional ByVal segment_UUID As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "segment_UUID"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_UUID}
            Try
                Return getList("getDriveOnSegment", sql_param_names, sql_param_values)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Makes the stored drive_on_segment rows for segment_UUID match incoming_dataset. A
        ''' dataset with no tables, or an empty drive_on_segment table, deletes what is stored.
        ''' Otherwise the rows are updated when some already exist and inserted when none do.
        ''' </summary>
        Public Sub editDriveOnSegment(ByVal segment_UUID As String, ByRef incoming_dataset As DataSet)
            Dim current_drive_on_segment_dataset As New DataSet
            ' Every exception, including a failed delete, update or insert, is passed on by the
            ' catch below, so callers can tell from this Sub whether the write happened.
            Try
                current_drive_on_segment_dataset = getDriveOnSegment(segment_UUID)
                ' Deletion passes the currently stored rows, not the incoming ones, to
                ' removeFromDB, and only when there is something to remove.
                If incoming_dataset.Tables.Count = 0 Then
                    If current_drive_on_segment_dataset.Tables(0).Rows.Count > 0 Then
                        removeFromDB("removeDriveOnSegment", current_drive_on_segment_dataset)
                    End If
                Else
                    ' When tables are present, one must be named drive_on_segment, or this lookup
                    ' yields Nothing and the Rows call throws.
                    If incoming_dataset.Tables("drive_on_segment").Rows.Count = 0 Then
                        If current_drive_on_segment_dataset.Tables(0).Rows.Count > 0 Then
                            removeFromDB("removeDriveOnSegment", current_drive_on_segment_dataset)
                        End If
                    Else
                        ' Before writing, the first table is renamed and the DataSetName is set to
                        ' the operation, so the caller's dataset is changed in place. The choice
                        ' between update and insert depends only on whether any row is stored, not
                        ' on which rows match.
                        If current_drive_on_segment_dataset.Tables(0).Rows.Count > 0 Then
                            incoming_dataset.Tables(0).TableName = "drive_on_segment"
                            incoming_dataset.DataSetName = "update_drive_on_segment"
                            updateDB("update_drive_on_segment", incoming_dataset)
                        Else
                            incoming_dataset.Tables(0).TableName = "drive_on_segment"
                            incoming_dataset.DataSetName = "insert_drive_on_segment"
                            insertIntoDB("insert_drive_on_segment", incoming_dataset)
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Reads agent profiles filtered by org_agent_site and agent_uuid. The data_value column is
        ''' then passed to unicodeDecodeDataColumn, the read-side counterpart of the
        ''' asciiEncodeDataColumn call in editAgentProfile.
        ''' </summary>
        Public Function getAgentProfile(Optional ByVal org_agent_site As String = "" _
                                      , Optional ByVal agent_uuid As String = "" _
                                      , Optional ByVal count_only As Boolean = False _
                                      , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "org_agent_site", "agent_uuid", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), org_agent_site, agent_uuid, convertCountOnly(count_only)}
            Dim agent_profile_dataset As New DataSet
            Try
                agent_profile_dataset = getList("getAgentProfile", sql_param_names, sql_param_values, row_count)
                unicodeDecodeDataColumn(agent_profile_dataset, "data_value")
                Return agent_profile_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Fetches the agent profile table layout by sending structure_only = 1 to getAgentProfile;
        ''' count_only is not part of the request. createAgentProfile uses the first table of this
        ''' result as the template for its new row.
        ''' </summary>
        Public Function getAgentProfileTemp(Optional ByVal count_only As Boolean = False _
                                      , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "structure_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}
            Try
                Dim agent_profile_dataset As New DataSet
                agent_profile_dataset = getList("getAgentProfile", sql_param_names, sql_param_values, row_count)
                Return agent_profile_dataset
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Creates one profile row for org_agent_site and agent_uuid. The user preferences dataset
        ''' is serialized into data_value, and the row is sent through insertIntoDB, which may fill
        ''' return_dataset. Errors are shown through DisplayError and reported as False instead of
        ''' being thrown.
        ''' </summary>
        Public Function createAgentProfile(ByVal org_agent_site As String _
                                         , ByVal agent_uuid As String _
                                         , ByVal user_preferences_dataset As DataSet _
                                         , Optional ByVal selected_site As String = "" _
                                         , Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim r As Boolean = False
            Try

                Dim profile_dataset As New DataSet
                profile_dataset = getAgentProfileTemp()
                Dim new_profile_dr As DataRow = profile_dataset.Tables(0).NewRow
                new_profile_dr("org_agent_site") = org_agent_site
                new_profile_dr("agent_uuid") = agent_uuid
                ' data_value is set only when the first preferences table passes isValidDatatable;
                ' otherwise the column keeps its default. A preferences dataset with no tables
                ' throws here and ends up as False.
                If General.isValidDatatable(user_preferences_dataset.Tables(0)) Then
                    new_profile_dr("data_value") = General.DataSetToByteArray(user_preferences_dataset)
                End If
                profile_dataset.Tables(0).Rows.Add(new_profile_dr)
                ' The result of insertIntoDB is returned as is, so False can mean either a caught
                ' exception or an insert that reported failure.
                r = insertIntoDB("createAgentProfile", profile_dataset, return_dataset, , , True, , selected_site)
            Catch ex As Exception
                DisplayError(ex, "createAgentProfile")
                r = False
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Writes back profiles read with getAgentProfile, encoding data_value with
        ''' asciiEncodeDataColumn first. Returns True only if the update does not throw; a failure
        ''' is shown through DisplayError and gives False.
        ''' </summary>
        Public Function editAgentProfile(ByRef agent_profile_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
            Dim r As Boolean = False
            ' temp refers to the same DataSet object as the argument, so any changes made to
            ' data_value are also seen by the caller's dataset after this call.
            Dim temp As DataSet = agent_profile_dataset
            Try
                asciiEncodeDataColumn(temp, "data_value")
                updateDB("editAgentProfile", temp, True, , selected_site)

                r = True
            Catch ex As Exception
                DisplayError(ex, "Error pdo 14972")
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Lists segment types, optionally filtered by belmemex_sg_class_id; an empty id sends an
        ''' empty filter value.
        ''' </summary>
        Public Function getBelmeMexRefSegmentTypeList(Optional ByVal belmemex_sg_class_id As String = "" _
                                          , Optional ByVal count_only As Boolean = False _
                                          , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "belmemex_sg_class_id", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_sg_class_id, convertCountOnly(count_only)}
            Try
                Return getList("getBelmeMexRefSegmentTypeList", sql_param_names, sql_param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists the segment classes whose ids getBelmeMexRefSegmentTypeList accepts as a filter.
        ''' </summary>
        Public Function getBelmeMexSegmentClassList(Optional ByVal count_only As Boolean = False _
                                          , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
            Try
                Return getList("getBelmeMexSegmentClassList", sql_param_names, sql_param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists install-as types for a segment type id, with the same count_only and row_count
        ''' handling as the other getList wrappers.
        ''' </summary>
        Public Function getSgInstallAsTypeList(Optional ByVal belmemex_sg_type_id As String = "" _
                                        , Optional ByVal count_only As Boolean = False _
                                        , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "belmemex_sg_type_id", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_sg_type_id, convertCountOnly(count_only)}
            Try
                Return getList("getSgInstallAsTypeList", sql_param_names, sql_param_values, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Last test dates per tech type for a site within the given GMT event range. Returns
        ''' Nothing when the query fails, so callers must allow for a missing result.
        ''' </summary>
        Public Function getAssetAllTechTypeLastTestDate(Optional ByVal site_code As String = "" _
                                               , Optional min_gmt_event As String = "" _
                                               , Optional ByRef max_gmt_event As String = "" _
                                               , Optional ByVal count_only As Boolean = False _
                                               , Optional ByRef row_count As String = "") As DataSet
            Dim sql_param_names() As String = {"sConnectToken", "site_code", "min_gmt_event", "max_gmt_event", "count_only"}
            Dim sql_param_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, min_gmt_event, max_gmt_event, convertCountOnly(count_only)}
            Dim return_ds As DataSet = Nothing
            Try
                return_ds = getList("getAssetAllTechTypeLastTestDate", sql_param_names, sql_param_values, row_count)
            Catch ex As Exception
                'Do nothing here, in case older versions of the PDL calling in.
            End Try
            Return return_ds
        End Function

        ''' <summary>
        ''' Stores gmt_last_export_test on the asset found by asset_UUID and writes it back with
        ''' update_asset. The lookup must return an asset table with a row, or Rows(0) throws and
        ''' the error is rethrown.
        ''' </summary>
        Public Sub editAssetGMTLastExportTest(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal gmt_last_export_test As String, ByVal selected_site As String)
            Try
                'Get the asset dataset
                Dim asset_dataset As DataSet
                Dim sql_name As String
                asset_dataset = getAssetsList(, asset_UUID)
                sql_name = "update_asset"

                ' The whole asset dataset is sent to updateDB after this single column is set;
                ' setAssetReferenceToModel instead first copies the asset table's changes to a new
                ' dataset.
                asset_dataset.Tables("asset").Rows(0)("lc_gmt_last_export_test") = gmt_last_export_test
                asset_dataset.DataSetName = sql_name
                updateDB(sql_name, asset_dataset, True, True, selected_site, True)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Reads the value written by editAssetGMTLastExportTest. The result is an empty string
        ''' both when the column is DBNull and when the lookup fails.
        ''' </summary>
        Public Function getAssetLastExportTest(ByVal asset_org_site As String, ByVal asset_UUID As String) As String
            Dim asset_dataset As DataSet
            Dim export_test_date As String = ""
            Try
                'Get the asset dataset
                asset_dataset = getAssetsList(, asset_UUID)
                If asset_dataset.Tables(0).Rows(0).Item("lc_gmt_last_export_test") Is DBNull.Value Then
                    export_test_date = ""
                Else
                    export_test_date = asset_dataset.Tables(0).Rows(0).Item("lc_gmt_last_export_test")
                End If

            Catch ex As Exception
                ' A missing asset, where Rows(0) throws, also ends here, so "" cannot tell a
                ' missing asset apart from one that was never export-tested.
                export_test_date = ""
            End Try
            Return export_test_date
        End Function

#End Region
    End Class
End Namespace
