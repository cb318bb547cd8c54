Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Math
Imports belmemex.util.General

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable


        ''' <summary>
        ''' Edit BelmeMex Local Model Reference.  
        ''' Whether a local model is inserted or edited, it will be re-inserted into the
        ''' DB as an insert statement (for technical reasons).
        ''' </summary>
        ''' <param name="model_dataset">It is expected that the 'model' and 'asset_model' tables have been edited or added to the model_dataset</param>
        Public Function editLocalModelReference(ByVal model_dataset As DataSet,
                                                Optional ByVal selected_site As String = "") As Boolean
            editLocalModelReference = False

            Dim dsAdded As DataSet
            Dim dsModified As DataSet
            Dim dsInsert As DataSet
            Dim dsUpdate As DataSet
            Dim sInsertDataSetName As String
            Dim sUpdateDataSetName As String
            ' Inserts and updates walk the tables in this array's order, so "model" rows are
            ' always sent before "asset_model" rows.
            Dim aTableList() As String = New String() {"model", "asset_model"}
            Try
                'Do all insertions first
                dsAdded = model_dataset.GetChanges(DataRowState.Added)
                ' GetChanges returns Nothing when no rows are in the requested state.
                If dsAdded IsNot Nothing Then
                    For Each sTableName As String In aTableList
                        If dsAdded.Tables.Contains(sTableName) Then
                            If sTableName = "model" Then
                                'This is because for technical reasons, 'model' uses 'insert_model_table'
                                sInsertDataSetName = "insert_" & sTableName & "_table"
                            Else
                                sInsertDataSetName = "insert_" & sTableName
                            End If
                            ' Each table is copied into its own dataset named after its interface,
                            ' so rows from different tables never share one call.
                            dsInsert = Global.belmemex.util.General.copyTableChangesToNewDataset(
                                dt:=dsAdded.Tables(sTableName),
                                dataset_name:=sInsertDataSetName
                            )
                            ' If the copy has no table or no rows, no call is made.
                            If dsInsert.Tables.Count > 0 AndAlso dsInsert.Tables(0).Rows.Count > 0 Then
                                Call insertIntoDB(sInsertDataSetName, dsInsert, Nothing, , , True, 1, selected_site)
                            End If
                        End If
                    Next
                End If

                'Then make all updates
                dsModified = model_dataset.GetChanges(DataRowState.Modified)
                If dsModified IsNot Nothing Then
                    For Each sTableName As String In aTableList
                        If dsModified.Tables.Contains(sTableName) Then
                            sUpdateDataSetName = "update_" & sTableName
                            dsUpdate = Global.belmemex.util.General.copyTableChangesToNewDataset(
                                dt:=dsModified.Tables(sTableName),
                                dataset_name:=sUpdateDataSetName
                            )
                            If dsUpdate.Tables.Count > 0 AndAlso dsUpdate.Tables(0).Rows.Count > 0 Then
                                Call updateDB(sUpdateDataSetName, dsUpdate, True, True, selected_site)
                            End If
                        End If
                    Next
                End If
                editLocalModelReference = True
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Purpose:  Edits a BelmeMex Agent register entry. 
        ''' </summary>
        ''' <param name="belmemex_agent_dataset">Contains a single row for a
        ''' belmemex agent register.</param>
        Public Function editBelmeMexAgent(ByVal belmemex_agent_dataset As DataSet,
                                      Optional ByVal encrypt_override As Boolean = False,
                                      Optional ByVal selected_site As String = "") As Boolean
            ' Only Modified rows are sent; added and deleted rows are ignored. A Nothing argument
            ' throws here, outside the Try.
            Dim belmemex_agent_update_dataset As DataSet = belmemex_agent_dataset.GetChanges(DataRowState.Modified)
            editBelmeMexAgent = False
            Try
                If Global.belmemex.util.General.isValidDataset(ds:=belmemex_agent_update_dataset) Then
                    belmemex_agent_update_dataset.DataSetName = "update_belmemex_agent"
                    ' The encryption is applied to the copy returned by GetChanges, so the
                    ' caller's rows keep their original values.
                    encryptDataColumn(belmemex_agent_update_dataset, "password")
                    encryptDataColumn(belmemex_agent_update_dataset, "data_value")
                    Call updateDB("update_belmemex_agent", belmemex_agent_update_dataset)
                End If
                ' This is True also when there were no modified rows. Any exception is swallowed
                ' and the method returns False.
                editBelmeMexAgent = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Purpose: Edits a BelmeMex User Group.
        ''' </summary>
        Public Function editGroup(ByRef group_dataset As DataSet) As Boolean
            Try
                ' The whole dataset is sent, not only its changes. On failure the error is shown
                ' and the method returns False.
                Call updateDB("editGroup", group_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 10393")
                editGroup = False
                Exit Function
            End Try
            editGroup = True
        End Function

        ''' <summary>
        ''' Edit belmemex.spa_alarm_reg
        ''' Note that this table is a global site table.  Updates take place at the UUID sleceted site.
        ''' </summary>
        Public Function editSpaAlarmReg(ByVal spa_alarm_reg_dataset As DataSet,
                                        Optional ByVal update_gmt_last_updated As Boolean = True,
                                        Optional ByVal selected_site As String = "") As Boolean
            Call updateDB("editSpaAlarmReg", spa_alarm_reg_dataset, update_gmt_last_updated, , selected_site)
        End Function

        ''' <summary>
        ''' Edits a spa_peak entry
        ''' </summary>
        Public Function editSpaPeak(ByVal spa_peak_dataset As DataSet) As Boolean
            ' A Nothing dataset returns False before any request is built.
            If spa_peak_dataset Is Nothing Then
                Return False
            End If

            Dim ws_result As String
            Dim aParamName() As String = New String() {"interface",
                                                       "sConnectToken"}
            Dim aParamValue() As String = New String() {"editSpaPeak",
                                                        _connectToken.GetSqlAuthenticationConnectionString()}
            Dim xmlDoc As XmlDocument
            xmlDoc = buildInterfaceReqXML("belmemex_interface", "editSpaPeak", aParamName, aParamValue)
            ' The last-update site and GMT are stamped before serialisation, so the stamp travels
            ' in the request.
            spa_peak_dataset = ClsUtil.setLastUpdateSiteAndGMT(spa_peak_dataset)
            Call buildDataSetXML(xmlDoc, "editSpaPeak_req", spa_peak_dataset)
            ' Both transports call the generic "updateDB" operation. The "editSpaPeak" interface
            ' name travels inside the XML.
            If _connectToken.isWebServices Then
                ws_result = _ISOAP.runSoapInterface("updateDB",
                                                    xmlDoc,
                                                    "",
                                                    _connectToken.GetSqlAuthenticationConnectionString()).InnerXml()
            Else
                ' _PDS is typed Object, so this call is bound late and resolved at run time.
                ws_result = _PDS.updateDB(xmlDoc).InnerXml
            End If
            ' Every call in this class follows the same pair of checks on the returned XML, in
            ' this order.
            checkForWebServicesReturnValues(ws_result)
            Call checkReturnStatus(ws_result)
        End Function


        ''' <summary>
        ''' Add this to editAssetTest Setup.  This is required due to the asset_num_data and asset
        ''' modifications.  In addition, we need to convert motor temp to celsius when the temperature
        ''' is in celsius.
        ''' Note that this table is a global site table.  Updates take place at the UUID sleceted site.
        ''' </summary>
        Public Sub editAssetTestSetupDataset(ByRef test_setup_dataset As DataSet,
                                             ByVal selected_site As String,
                                             Optional ByVal save_motor_temp_as_celsius As Boolean = False)
            Dim dtAsset_num_data As DataTable = Nothing
            Try
                For Each dt As DataTable In test_setup_dataset.Tables
                    ' DataTable.GetChanges returns a copy of only the added, modified and deleted
                    ' rows, or Nothing when the table has none. Tables with no changes are
                    ' skipped.
                    dtAsset_num_data = dt.GetChanges
                    If dtAsset_num_data IsNot Nothing Then
                        ' Any table whose name is not one of these three is ignored, even if it
                        ' has changes.
                        Select Case dt.TableName
                            Case "q_belmemex_ts_num_data_by_asset"
                                'Convert Motor Temp to Celsius if necessary
                                Dim ds As New DataSet("update_ts_asset_num_data")
                                If save_motor_temp_as_celsius Then
                                    For y = 0 To dtAsset_num_data.Rows.Count - 1
                                        If dtAsset_num_data.Rows(y).Item("ts_point_name").ToString = "Motor Temp" Then
                                            dtAsset_num_data.Rows(y).Item("data_value") = ConvertFahrenheitToCelsius(dtAsset_num_data.Rows(y).Item("data_value"))
                                            ' The matching source row is found by ts_id, and the
                                            ' search stops at the first match. The loop writes the
                                            ' converted Celsius value back into the caller's table,
                                            ' because the caller's dataset is passed ByRef and should
                                            ' show the value that was saved.
                                            For x = 0 To test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows.Count - 1
                                                If test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows(x).Item("ts_id").ToString = dtAsset_num_data.Rows(y).Item("ts_id").ToString Then
                                                    test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows(x).Item("data_value") = dtAsset_num_data.Rows(y).Item("data_value")
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                ' The GetChanges copy belongs to no DataSet, so it can be added
                                ' here. Renaming it afterwards changes only the copy; the caller's
                                ' table keeps its query name.
                                ds.Tables.Add(dtAsset_num_data)
                                ds.Tables(0).TableName = "ts_asset_num_data"
                                ' Each changed table goes in its own updateDB call. If a later
                                ' table fails, the tables sent before it are already saved.
                                Call updateDB(ds.DataSetName, ds, True, False, selected_site)
                            Case "q_belmemex_ts_test_locations_by_asset_id"
                                'Update ts_test_location
                                Dim ds As New DataSet("update_ts_test_location")
                                ds.Tables.Add(dtAsset_num_data)
                                ds.Tables(0).TableName = "ts_test_location"
                                Call updateDB(ds.DataSetName, ds, True, False, selected_site)
                            Case "q_belmemex_ts_probe"
                                'Update ts_probe
                                Dim ds As New DataSet("update_ts_probe")
                                ds.Tables.Add(dtAsset_num_data)
                                ds.Tables(0).TableName = "ts_probe"
                                Call updateDB(ds.DataSetName, ds, True, False, selected_site)
                        End Select
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Function editTestBaseline(ByVal test_type_id As Integer,
                                         ByVal asset_org_site As String,
                                         ByVal asset_UUID As String,
                                         ByVal belmemex_as_sect_id As Integer,
                                         ByVal gmt_event As String,
                                         ByVal baseline As Integer,
                                         Optional ByVal update_gmt_last_updated As Boolean = True) As Boolean
            Dim xmlDoc As XmlDocument
            Dim aInterfaceName As String() = New String() {"interface",
                                                             "sConnectToken"}
            Dim aInterfaceValue As String() = New String() {"editTestBaseline",
                                                              _connectToken.GetSqlAuthenticationConnectionString()}
            Dim sDataSetName As String = ""
            Dim sSiteCode As String = ""
            Dim sLoginId As String = ""
            Dim ws_result As String
            Try
                ' This runs before the XML is built so its three strings are ready for the stamp
                ' nodes below. sDataSetName is the string written into gmt_last_updated, despite
                ' its name.
                Call ClsUtil.setLastUpdateSiteAndGMT(sDataSetName, sSiteCode, sLoginId)
                'Prep xml for interface request
                xmlDoc = buildInterfaceReqXML("belmemex_interface", "editTestBaseline", aInterfaceName, aInterfaceValue)
                ' Each buildNode call attaches under the named parent node. Parents must therefore
                ' be built before their children: editTestBaseline_req, then data, then
                ' update_test_baseline, then belmemex_test_event.
                buildNode(xmlDoc, "editTestBaseline_req", "data")
                buildNode(xmlDoc, "data", "update_test_baseline")
                buildNode(xmlDoc, "update_test_baseline", "belmemex_test_event")
                buildNode(xmlDoc, "belmemex_test_event", "test_type_id", test_type_id.ToString)
                buildNode(xmlDoc, "belmemex_test_event", "asset_org_site")
                buildNode(xmlDoc, "belmemex_test_event", "asset_UUID", asset_UUID.ToString)
                buildNode(xmlDoc, "belmemex_test_event", "belmemex_as_sect_id", belmemex_as_sect_id.ToString)
                buildNode(xmlDoc, "belmemex_test_event", "gmt_event", gmt_event)
                buildNode(xmlDoc, "belmemex_test_event", "baseline", baseline.ToString)
                ' When this is False, the three last-update nodes are left out of the request
                ' entirely.
                If update_gmt_last_updated Then
                    buildNode(xmlDoc, "belmemex_test_event", "gmt_last_updated", sDataSetName)
                    buildNode(xmlDoc, "belmemex_test_event", "last_upd_db_site", sSiteCode)
                    buildNode(xmlDoc, "belmemex_test_event", "last_upd_db_id", sLoginId)
                End If
                ' The pending flag is added only when the field tester is local.
                If isFieldTesterLocal() Then
                    buildNode(xmlDoc, "belmemex_test_event", "lc_isPending", "2")
                End If
                'Make the WS interface call
                If _connectToken.isWebServices Then
                    ws_result = _ISOAP.runSoapInterface(
                        "updateDB",
                        xmlDoc,
                        "",
                        _connectToken.GetSqlAuthenticationConnectionString()
                    ).InnerXml()
                Else
                    ws_result = _PDS.updateDB(xmlDoc).InnerXml
                End If
                checkForWebServicesReturnValues(ws_result)
                Call checkReturnStatus(ws_result)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function editAssetHealthLevel(ByVal asset_org_site As String, _
                                             ByVal asset_UUID As String, _
                                             ByVal health_level_id As Integer, _
                                             ByVal agent_site As String, _
                                             ByVal agent_uuid As String, _
                                             ByVal site_code As String, _
                                             Optional ByVal update_asset_health_table As Boolean = True) As Boolean
            Dim sInterfaceName As String = "editAssetHealthLevel"
            Dim saParamNames() As String = New String() {"sConnectToken", _
                                                         "asset_org_site", _
                                                         "asset_UUID", _
                                                         "health_level_id", _
                                                         "agent_site", _
                                                         "agent_uuid", _
                                                         "siteCode", _
                                                         "updateAssetHealthTable"}
            ' These values pair with saParamNames by position. Both arrays must keep the same
            ' length and order.
            Dim saParamValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, _
                                                          "", _
                                                          asset_UUID, _
                                                          health_level_id, _
                                                          "", _
                                                          agent_uuid, _
                                                          site_code, _
                                                          convertCountOnly(update_asset_health_table)}
            ' The request is built outside the Try, so a failure here propagates instead of
            ' returning False.
            Dim xmlDoc As XmlDocument = buildInterfaceReqXML("belmemex_interface", sInterfaceName, _
                                                             saParamNames, saParamValues)
            Try
                Dim ws_result As String
                If _connectToken.isWebServices Then
                    ' This method calls its own SOAP operation, not the generic updateDB.
                    ws_result = _ISOAP.runSoapInterface("editAssetHealthLevel", xmlDoc, "", _
                                                       _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    ws_result = _PDS.editAssetHealthLevel(xmlDoc).InnerXml
                End If
                checkForWebServicesReturnValues(ws_result)
                checkReturnStatus(ws_result)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Edit asset_num_data table with the operating speed
        ''' </summary>
        Public Sub editAssetOperatingSpeed(ByVal asset_org_site As String,
                                           ByVal asset_UUID As String,
                                           ByVal operating_speed As Integer,
                                           ByVal selected_site As String)
            Dim asInterfaceParamNames As String() = New String() {"sConnectToken",
                                                                  "asset_org_site",
                                                                  "asset_UUID",
                                                                  "an_type_code"}
            ' The values pair with asInterfaceParamNames by position.
            Dim asInterfaceParamValues As String() = New String() {_connectToken.GetSqlAuthenticationConnectionString,
                                                                   "",
                                                                   asset_UUID,
                                                                   "123"}
            Dim ds As New DataSet
            Dim sDataSetName As String = "update_asset_num_data"
            Try
                ' getList replaces the empty DataSet created above.
                ds = getList("getAssetNumDataEntry", asInterfaceParamNames, asInterfaceParamValues)
                ' Only the first returned row is edited. An empty result throws, and the error is
                ' rethrown below with the original as its inner exception.
                ds.Tables("asset_num_data").Rows(0).Item("data_value") = operating_speed
                ' The "s" format gives yyyy-MM-ddTHH:mm:ss in UTC, and nine zero fractional digits
                ' are appended to it.
                ds.Tables("asset_num_data").Rows(0).Item("gmt_last_updated") = DateTime.Now.ToUniversalTime.ToString("s") & ".000000000"
                ds.DataSetName = sDataSetName
                ' The whole fetched dataset is sent, not only GetChanges.
                Call updateDB(sDataSetName, ds)
            Catch ex As Exception
                Throw New Exception("PDO::editAssetOperatingSpeed - invalid parameters", ex)
            End Try
        End Sub

        Public Function editUserAA(ByRef user_aa_dataset As DataSet,
                                   ByVal selected_site As String) As Boolean
            ' Only Modified rows are sent. When there are none, the method returns False without
            ' making any call.
            Dim edit_ds As DataSet = user_aa_dataset.GetChanges(DataRowState.Modified)
            editUserAA = False
            ' Limits edited row by row (the Edit Template window's q_belmemex_aa_mlocs_by_user_global)
            ' are sent as their templates, with the edited values written into each data_value.
            If edit_ds IsNot Nothing AndAlso isValidDatatable(edit_ds, "q_belmemex_aa_mlocs_by_user_global") Then
                edit_ds = getUserAAWithEditedLimits(edit_ds.Tables("q_belmemex_aa_mlocs_by_user_global"))
            End If
            If Not isValidDataset(edit_ds) Then
                Exit Function
            End If
            Try
                Call updateDB("edit_user_aa", edit_ds, , , selected_site)
                editUserAA = True
            Catch
                editUserAA = False
            End Try
        End Function

        ''' <summary>
        ''' The templates of the edited limits (getUserAAByTmpID), each with the limits' new values
        ''' written into its data_value (rows of the same point, section and calc type), as changes.
        ''' </summary>
        Private Function getUserAAWithEditedLimits(ByVal edited_limits As DataTable) As DataSet
            Dim templates As New DataSet
            Dim ids As New List(Of String)
            For Each edited As DataRow In edited_limits.Rows
                If Not ids.Contains(edited("user_g_aa_id").ToString) Then ids.Add(edited("user_g_aa_id").ToString)
            Next
            For Each user_g_aa_id As String In ids
                Dim request As DataSet = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
                request.Tables(0).Rows.Add(user_g_aa_id)
                Dim template As DataSet = getUserAAByTmpID(request)
                If Not isValidDataset(template) Then Continue For
                Dim inner As DataSet = GetInnerDataSet(template, "data_value")
                If inner.Tables.Count = 0 Then Continue For
                For Each edited As DataRow In edited_limits.Rows
                    If edited("user_g_aa_id").ToString <> user_g_aa_id Then Continue For
                    For Each limit As DataRow In inner.Tables(0).Rows
                        If limit("belmemex_mloc_id").ToString = edited("belmemex_mloc_id").ToString AndAlso
                           limit("belmemex_as_sect_id").ToString = edited("belmemex_as_sect_id").ToString AndAlso
                           limit("calc_type_id").ToString = edited("calc_type").ToString Then
                            limit("value") = edited("value")
                        End If
                    Next
                Next
                template.Tables(0).Rows(0)("data_value") = DataSetToByteArray(inner)
                templates.Merge(template.Tables(0).GetChanges(DataRowState.Modified))
            Next
            Return templates
        End Function

        ''' <summary>
        ''' Set asset warning reference.  Tables 'asset' will be edited and the lc_aa->lc_aa_local_as set to the appropriate value.
        ''' </summary>
        ''' <param name="asset_list_dataset">Expects an item table.</param>
        Public Function setAssetWarningReference(ByVal asset_warning_reference_type As asset_warning_reference_type,
                                                 ByVal asset_list_dataset As DataSet,
                                                 Optional ByVal lc_aa_tmp_id As String = "",
                                                 Optional ByVal selected_site As String = "") As Boolean
            Dim edit_ds As New DataSet
            Dim item_row As DataRow
            ' The enum is mapped to the stored value by subtracting one: type 1 becomes "0" and
            ' type 2 becomes "1". The mapping is computed before the range check below.
            Dim asset_aa_local As String = asset_warning_reference_type - 1

            Try
                'Since we're using bitmap numbers, check boundaries
                If asset_warning_reference_type > 2 _
                Or asset_warning_reference_type < 1 Then
                    Throw New Exception("Please enter a valid value for asset_warning_reference_type.")
                End If
                If asset_warning_reference_type = asset_warning_reference_type.Global _
                And lc_aa_tmp_id.Length = 0 Then
                    Throw New Exception("lc_aa_tmp_id is required when asset_warning_reference_type is Global.")
                End If
                For Each item_row In asset_list_dataset.Tables("item").Rows
                    item_row.Item("lc_aa_local_as") = asset_aa_local
                    'Clear out lc_aa_tmp_id if asset is set to local or user ref
                    If asset_aa_local = 0 Then
                        item_row.Item("lc_aa_tmp_id") = lc_aa_tmp_id
                    End If
                Next
                ' The first table is assumed to be the "item" table. It is renamed to "asset" for
                ' the call and renamed back afterwards, on failure as well, so the caller's
                ' dataset keeps its table name.
                asset_list_dataset.Tables(0).TableName = "asset"
                asset_list_dataset.DataSetName = "update_asset_aa_ref"
                'Clean up item from assetListProvider in case it hasn't been updated yet.
                If asset_list_dataset.Tables(0).Columns.Contains("asset_UUID") Then
                    ' This column rename is not undone, so the caller's table keeps "UUID" after
                    ' the call.
                    asset_list_dataset.Tables(0).Columns("asset_UUID").ColumnName = "UUID"
                End If
                Call updateDB(asset_list_dataset.DataSetName, asset_list_dataset, , , selected_site)
                asset_list_dataset.Tables(0).TableName = "item"
            Catch ex As Exception
                asset_list_dataset.Tables(0).TableName = "item"
                Return False
            End Try
        End Function


        Public Function setAssetWarningReference(ByVal asset_warning_reference_type As asset_warning_reference_type,
                                                 ByVal asset_org_site As String, ByVal asset_UUID As String,
                                                 ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String,
                                                 Optional ByVal lc_aa_tmp_id As String = "",
                                                 Optional ByVal selected_site As String = "") As Boolean
            Dim asset_aa_local As String
            Dim asset_dt As DataTable
            Dim asset_row As DataRow
            Dim asset_edit_ds As DataSet

            Try
                'Since we're using bitmap numbers, check boundaries
                If asset_warning_reference_type > 2 _
                Or asset_warning_reference_type < 1 Then
                    Throw New Exception("Please enter a valid value for asset_warning_reference_type.")
                End If
                If asset_warning_reference_type = asset_warning_reference_type.Global _
                And lc_aa_tmp_id.Length = 0 Then
                    Throw New Exception("lc_aa_tmp_id is required when asset_warning_reference_type is Global.")
                End If
                ' This uses the same mapping as the list overload: type 1 becomes "0" and type 2
                ' becomes "1".
                asset_aa_local = asset_warning_reference_type - 1
                'Retrieve the asset record for editing
                asset_dt = getAssetDataSet(asset_UUID, as_db_site, as_db_id, as_type_code).Tables("asset")
                ' The stored asset row is copied into a dataset named "update_asset". The name of
                ' that copy is what updateDB receives as its interface name.
                asset_edit_ds = copyTableToNewDataset(asset_dt, "update_asset")
                'Set lc_aa_local_as
                For Each asset_row In asset_edit_ds.Tables("asset").Rows
                    asset_row.Item("lc_aa_local_as") = asset_aa_local
                    'Clear out lc_aa_tmp_id if asset is set to local or user ref
                    If lc_aa_tmp_id.Length > 0 Then
                        asset_row.Item("lc_aa_tmp_id") = lc_aa_tmp_id
                    End If
                Next
                updateDB(asset_edit_ds.DataSetName, asset_edit_ds, , , selected_site)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Post user changes to a watch list
        ''' </summary>
        Public Function postWatchListChanges(ByRef watch_list_dataset As DataSet,
                                             ByVal selected_site As String) As Boolean
            ' A Nothing or invalid dataset returns False before any request is made.
            If Not isValidDataset(ds:=watch_list_dataset) Then
                Return False
            End If
            postWatchListChanges = False
            'At this time, we're not going to allow the deletion of entire watch lists.
            Dim dsAdds As DataSet = watch_list_dataset.GetChanges(DataRowState.Added)
            Dim dsUpdates As DataSet = watch_list_dataset.GetChanges(DataRowState.Modified)
            ' Deletes are chosen from every row in the first table with rstat_type_code '0',
            ' whether or not the row changed. Such a row is sent for deletion on every call.
            Dim dsDeletes As DataSet = copySelectionToNewDataset(
                dt:=watch_list_dataset.Tables(index:=0),
                select_statement:="rstat_type_code = '0'",
                new_dataset_name:="delete_watch_list")
            Try
                'Do Adds first
                Call removeSoftDeletedRows(ds:=dsAdds)
                If isValidDataset(dsAdds) Then
                    If isValidDatatable(dsAdds.Tables(0)) Then
                        ' data_value is ascii-encoded on each GetChanges copy just before it is
                        ' sent.
                        Call asciiEncodeDataColumn(dsAdds, "data_value", "")
                        dsAdds.DataSetName = "insert_watch_list"
                        Call insertIntoDB("insert_watch_list", dsAdds, , , , True, , selected_site)
                        postWatchListChanges = True
                    End If
                End If
                'Updates...
                Call removeSoftDeletedRows(ds:=dsUpdates)
                If isValidDataset(dsUpdates) Then
                    If isValidDatatable(dsUpdates.Tables(0)) Then
                        Call asciiEncodeDataColumn(dsUpdates, "data_value", "")
                        dsUpdates.DataSetName = "update_watch_list"
                        Call updateDB("update_watch_list", dsUpdates, True, True, selected_site)
                        postWatchListChanges = True
                    End If
                End If
                'Deletes (which are soft deletions)
                If isValidDataset(dsDeletes) Then
                    If isValidDatatable(dsDeletes.Tables(0)) Then
                        ' The delete result overwrites the earlier value. When deletes exist, it
                        ' alone decides the return value. Otherwise the result is True if any add
                        ' or update was sent.
                        postWatchListChanges = removeFromDB("delete_watch_list", dsDeletes)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Edit a watch item name
        ''' </summary>
        Public Function editWatchList(ByRef watch_list_dataset As DataSet) As Boolean
            ' Only Modified rows are sent. When there are none, the method returns False.
            Dim edits_ds As DataSet = watch_list_dataset.GetChanges(DataRowState.Modified)
            editWatchList = False
            If isValidDataset(edits_ds) Then
                Try
                    If isValidDatatable(edits_ds.Tables(0)) Then
                        Call asciiEncodeDataColumn(edits_ds, "data_value", "")
                        edits_ds.DataSetName = "update_watch_list"
                        Call updateDB("update_watch_list", edits_ds)
                        editWatchList = True
                    End If
                Catch
                    editWatchList = False
                End Try
            End If
        End Function

        ''' <summary>
        ''' createWatchList  inserts the watchlist into the database.  That is, it creates a watchlist.
        ''' </summary>
        Public Function createWatchList(ByRef watchlist_dataset As DataSet,
                                        Optional ByVal selected_site As String = "") As Boolean
            ' Only Added rows are inserted. When there are none, the method returns False.
            Dim insert_ds As DataSet = watchlist_dataset.GetChanges(DataRowState.Added)
            createWatchList = False
            If isValidDataset(insert_ds) Then
                Try
                    If isValidDatatable(insert_ds.Tables(0)) Then
                        Call asciiEncodeDataColumn(insert_ds, "data_value", "")
                        insert_ds.DataSetName = "insert_watch_list"
                        Call insertIntoDB("insert_watch_list", insert_ds, , , , , , selected_site)
                        createWatchList = True
                    End If
                Catch
                    createWatchList = False
                End Try
            End If
        End Function
        ''' <summary>
        ''' Delete a watch list from a watch_list_dataset.
        ''' </summary>
        ''' <returns>
        ''' deleteWatchList is a soft delete operation.  The watchlist is not actually removed from the
        ''' database.
        ''' </returns>
        Public Function deleteWatchList(ByRef watch_list_dataset As DataSet) As Boolean
            Dim dsDeletes As DataSet
            deleteWatchList = False
            Try
                If isValidDataset(watch_list_dataset) Then
                    ' Rows are selected by rstat_type_code '0', whatever their row state. When no
                    ' row matches, the method returns False.
                    dsDeletes = copySelectionToNewDataset(
                        dt:=watch_list_dataset.Tables(index:=0),
                        select_statement:="rstat_type_code = '0'",
                        new_dataset_name:="delete_watch_list")
                    If isValidDataset(dsDeletes) Then
                        If isValidDatatable(dsDeletes.Tables(0)) Then
                            deleteWatchList = removeFromDB("delete_watch_list", dsDeletes)
                        End If
                    End If
                End If
            Catch
                deleteWatchList = False
            End Try
        End Function


        ''' <summary>
        ''' Get list of BELMEMEX belmemex_logon and belmemex_agent entries
        ''' </summary>
        ''' <param name="count_only">Optional parameters to allow only a count of rows.</param>
        Public Function getBelmeMexLogonAgentList(Optional ByVal count_only As Boolean = False,
                              Optional ByRef row_count As String = "") As DataSet
            Dim saParamNames() As String = New String() {"sConnectToken",
                                                         "count_only"}
            ' row_count is ByRef and is passed through to getList. Any failure returns Nothing, so
            ' callers must check for it.
            Dim saParamValues() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString,
                                                          convertCountOnly(count_only)}
            Try
                'Try getList, but if getList fails, then return Nothing.
                getBelmeMexLogonAgentList = getList("getBelmeMexLogonAgentList", saParamNames, saParamValues, row_count)
            Catch ex As Exception
                getBelmeMexLogonAgentList = Nothing
            End Try

        End Function


        ''' <summary>
        ''' Logoff from BelmeMex.  Remove a single BelmeMex_logon_agent row from database.
        ''' </summary>
        Public Function Logoff(ByRef belmemex_agent_dataset As DataSet) As Boolean
            Try
                ' Every row the dataset carries is removed through the "Logoff" interface.
                Logoff = removeFromDB("Logoff", belmemex_agent_dataset)

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 11009")
                Logoff = False
                Exit Function
            End Try
        End Function

        ''' <summary>
        ''' Purpose:  To delete a BELMEMEX Agent register entry that has its 
        ''' information deemed out of date so that a seat may become available
        ''' to other users.
        ''' Other notes: This is related to "Logoff" becuase it is a logoff function.
        ''' However, a logoff function is typically initiated by the user.  Therefore,
        ''' it is not easy to implement the automatic seat deletion process in the same
        ''' manner as the Logoff.   This is why we have the separate interface "deleteExpiredSeats"
        ''' which is initiated by the peripheral services.  
        ''' </summary>
        ''' <param name="seat_expiration_in_gmt">Time where if the logoff time comes before this time, then the seat is
        ''' removed. If an empty string is used, the kind of expiration time used
        ''' is configured in the mbaserv.eng file using the parameter "SEATEXPIRTIME$".
        ''' Time format should be as follows:
        ''' YEAR-MO-DY HR:MI:SS
        ''' For example, 2001-12-25 13:34:01
        ''' </param>
        ''' <param name="logon_type_exception">Default format is N'T', '1'.   Logoff will not delete if the
        ''' logon_type is the exception type(s).   This example is the default case
        ''' where we do not delete T (terminal) or 1 (webportal) logon types because
        ''' these entries are inserted by /setup/PeriphServicesConfig.asp to force
        ''' the interface to wait three days for an automatic seat delete.  
        ''' </param>
        Public Function deleteExpiredSeats(Optional ByVal seat_expiration_in_gmt As String = "",
                                           Optional ByVal logon_type_exception As String = "") As Boolean
            Dim aParamName() As String = New String() {"interface",
                                                       "sConnectToken",
                                                       "seatExpirationTime",
                                                       "logOnTypeExceptionList"}
            ' Empty strings are passed through unchanged, so the server's own defaults apply.
            Dim aParamValue() As String = New String() {"deleteExpiredSeats",
                                                        _connectToken.GetSqlAuthenticationConnectionString,
                                                        seat_expiration_in_gmt,
                                                        logon_type_exception}
            Dim xmlDoc As XmlDocument = buildInterfaceReqXML("belmemex_interface", "deleteExpiredSeats", aParamName, aParamValue)
            Try
                Dim ws_result As String
                If _connectToken.isWebServices Then
                    ' This method calls its own SOAP operation, not the generic updateDB.
                    ws_result = _ISOAP.runSoapInterface("deleteExpiredSeats", _
                                                        xmlDoc, _
                                                        "", _
                                                        _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    ws_result = _PDS.deleteExpiredSeats(xmlDoc).InnerXml
                End If
                checkForWebServicesReturnValues(ws_result)
                checkReturnStatus(ws_result)
                ' True is returned only when both checks complete without throwing; any exception
                ' returns False.
                Return True
            Catch
                Return False
            End Try
        End Function


    End Class
End Namespace
