' Pushes edits made to in-memory DataSets back to the data store, either through a SOAP interface
' or directly through _PDS, depending on _connectToken.isWebServices. Most public routines pick
' out the changed rows of one or more tables and hand them to updateDB or insertIntoDB under an
' interface name. updateDB stamps update and pending information, wraps the data as XML in a
' request document and checks the reply. postTestChanges coordinates a whole test event in a fixed
' order: soft-deleted rows are removed first, then added rows are inserted, then remaining changes
' are updated, with alarm and peak tables matched by ordering_seq. Several routines change the
' caller's DataSet in place, such as table names, dataset names and encoded columns.
Imports PDL
Imports belmemex.util
Imports System.Data
Imports System.Xml
Imports System.Xml.XPath
Imports belmemex.util.clsISOAP
Imports Microsoft.VisualBasic.Strings
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable

        ''' <summary>
        ''' Makes three passes over the same dataset in a fixed order: soft-deleted rows go to
        ''' removeFromDB, added rows go to insertIntoDB, then every non-empty table goes to
        ''' updateDB, which keeps only changed rows. When bypass_spa_alarm_tables is True, the spa
        ''' alarm and peak tables are skipped in all three passes. Failures in the insert and update
        ''' passes don't stop the loop; the first one is rethrown at the end. An exception from the
        ''' delete pass is not held back and ends the method at once.
        ''' </summary>
        Public Sub postTestChanges(ByVal test_event_dataset As DataSet, Optional ByRef bypass_spa_alarm_tables As Boolean = False, Optional ByVal update_gmt_last_updated As Boolean = True, Optional ByVal selected_site As String = "")
            If Not isValidDataset(test_event_dataset) Then Exit Sub
            ' Nothing is sent when the first table has no rows, even if later tables hold changes.
            If test_event_dataset.Tables(0).Rows.Count = 0 Then Exit Sub

            Try
                Dim update_dataset As DataSet
                Dim post_error As Exception = Nothing
                Dim last_upd_gmt As String = ""
                Dim last_upd_db_site As String = ""
                Dim last_upd_db_id As String = ""
                ' Only the first row of the test event table is stamped, with whatever strings
                ' ClsUtil.setLastUpdateSiteAndGMT leaves in the three variables. Writing to an
                ' unchanged row marks it Modified, so the stamp itself makes that row a change for
                ' the update pass.
                If test_event_dataset.Tables.Contains("q_belmemex_test_event_by_asset") Then
                    Dim iGMT As Integer = 0
                    Dim iID As Integer = 0
                    ClsUtil.setLastUpdateSiteAndGMT(last_upd_gmt, last_upd_db_site, last_upd_db_id, iGMT, iID)
                    test_event_dataset.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("gmt_last_updated") = last_upd_gmt
                    test_event_dataset.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("last_upd_db_site") = last_upd_db_site
                    test_event_dataset.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("last_upd_db_id") = last_upd_db_id
                End If

                'Handle deleted rows
                Dim delete_dataset As DataSet
                ' getSoftDeletedRows works on the full dataset before the added-row split is
                ' taken; removeSoftDeletedRows then drops those rows from the split so a row
                ' flagged for deletion is not also inserted.
                delete_dataset = getSoftDeletedRows(test_event_dataset)
                Dim new_test_event_dataset As DataSet = test_event_dataset.GetChanges(DataRowState.Added)
                removeSoftDeletedRows(new_test_event_dataset)
                Dim changed_test_event_dataset As DataSet = test_event_dataset.GetChanges(DataRowState.Modified)
                removeSoftDeletedRows(changed_test_event_dataset)

                If isValidDataset(delete_dataset) Then
                    For Each dt As DataTable In delete_dataset.Tables
                        If dt.Rows.Count > 0 Then
                            ' For alarm and peak tables the delete is sent only when
                            ' bypass_spa_alarm_tables is False; every other table is deleted
                            ' unconditionally. Each table goes to removeFromDB as its own
                            ' single-table dataset under its own table name.
                            If dt.TableName = "q_belmemex_spa_alarm_reg" Or dt.TableName = "q_belmemex_spa_peak" Then 'Future we want to remove the delete when the peaks are set to use ordering sequence as key again.  IT hasn't been tested.
                                If bypass_spa_alarm_tables = False Then
                                    removeFromDB(dt.TableName, copyTableToNewDataset(dt, dt.TableName))
                                End If
                            Else
                                removeFromDB(dt.TableName, copyTableToNewDataset(dt, dt.TableName))
                            End If
                        End If
                    Next
                End If


                ' removeDeletedAlarms compares the stored alarm registrations for the asset, test
                ' type and section of the first test event row against the incoming alarm table.
                ' Both tables must therefore be present and the event table non-empty.
                If bypass_spa_alarm_tables = False Then
                    If test_event_dataset.Tables.Contains("q_belmemex_spa_alarm_reg") And test_event_dataset.Tables.Contains("q_belmemex_test_event_by_asset") Then
                        If test_event_dataset.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
                            With test_event_dataset.Tables("q_belmemex_test_event_by_asset").Rows(0)
                                removeDeletedAlarms(test_event_dataset.Tables("q_belmemex_spa_alarm_reg"), .Item("asset_uuid").ToString, .Item("test_type_id").ToString, .Item("belmemex_as_sect_id").ToString)
                            End With
                        End If
                    End If
                End If

                If isValidDataset(new_test_event_dataset) Then
                    ' raw_data is converted to Base64 on the added-row split before the tables are
                    ' copied. The interface name is "insert_" plus the table name, e.g.
                    ' q_belmemex_spa_peak becomes insert_q_belmemex_spa_peak.
                    convertSinglestoBase64(new_test_event_dataset, "raw_data")
                    For Each changed_datatable As DataTable In new_test_event_dataset.Tables
                        If changed_datatable.Rows.Count > 0 Then
                            update_dataset = copyTableToNewDataset(changed_datatable, "insert_" & changed_datatable.TableName)
                            ' A failure on one table is caught so the remaining tables are still
                            ' inserted. The first error is raised to the caller once the rest are sent.
                            Try
                                If changed_datatable.TableName = "q_belmemex_spa_alarm_reg" Or changed_datatable.TableName = "q_belmemex_spa_peak" Then 'Future we want to remove the delete when the peaks are set to use ordering sequence as key again.  IT hasn't been tested.
                                    If bypass_spa_alarm_tables = False Then
                                        insertIntoDB("insert_" & changed_datatable.TableName, update_dataset, Nothing, "", "", update_gmt_last_updated, 1, selected_site)
                                    End If
                                Else
                                    insertIntoDB("insert_" & changed_datatable.TableName, update_dataset, Nothing, "", "", update_gmt_last_updated, 1, selected_site)
                                End If
                            Catch ex As Exception
                                If post_error Is Nothing Then post_error = ex
                            End Try
                        End If
                    Next
                End If

                ' The update pass walks the whole dataset, not only modified rows. updateDB is
                ' called with update_new_data_only True, so it keeps only the rows that GetChanges
                ' returns.
                If isValidDataset(test_event_dataset) Then
                    If test_event_dataset.Tables.Contains("q_belmemex_test_event_channel_test_setup") Then
                        ' The rename is made on the caller's dataset and lasts after the call. The
                        ' later check for belmemex_test_event_channel_test_setup relies on this
                        ' new name.
                        test_event_dataset.Tables("q_belmemex_test_event_channel_test_setup").TableName = "belmemex_test_event_channel_test_setup"
                    End If
                    convertSinglestoBase64(test_event_dataset, "raw_data")
                    For Each changed_datatable As DataTable In test_event_dataset.Tables
                        If changed_datatable.Rows.Count > 0 Then
                            update_dataset = copyTableToNewDataset(changed_datatable, "update_" & changed_datatable.TableName)
                            ' stripTemplateRows works on the copied update set, not on the
                            ' caller's table.
                            stripTemplateRows(update_dataset, "ordering_seq")
                            Try
                                ' For alarm and peak tables, a copy row whose ordering_seq matches
                                ' a soft-deleted row or a newly inserted row is deleted from the
                                ' update set, since the delete and insert passes already handled
                                ' it. The filter puts the value unquoted, e.g. ordering_seq 4
                                ' gives "ordering_seq = 4", and only the first match is deleted.
                                If changed_datatable.TableName = "q_belmemex_spa_alarm_reg" Or changed_datatable.TableName = "q_belmemex_spa_peak" Then 'Future we want to remove the delete when the peaks are set to use ordering sequence as key again.  IT hasn't been tested.
                                    If Not delete_dataset Is Nothing Then
                                        If delete_dataset.Tables.Contains(changed_datatable.TableName) Then
                                            For Each drow As DataRow In delete_dataset.Tables(changed_datatable.TableName).Rows
                                                Dim drows() As DataRow = update_dataset.Tables(changed_datatable.TableName).Select("ordering_seq = " & drow.Item("ordering_seq"))
                                                If drows.Length > 0 Then
                                                    drows(0).Delete()
                                                End If
                                            Next
                                        End If
                                    End If
                                    If Not new_test_event_dataset Is Nothing Then
                                        If new_test_event_dataset.Tables.Contains(changed_datatable.TableName) Then
                                            For Each drow As DataRow In new_test_event_dataset.Tables(changed_datatable.TableName).Rows
                                                Dim drows() As DataRow = update_dataset.Tables(changed_datatable.TableName).Select("ordering_seq = " & drow.Item("ordering_seq"))
                                                If drows.Length > 0 Then
                                                    drows(0).Delete()
                                                End If
                                            Next
                                        End If
                                    End If
                                End If


                                ' Alarm and peak updates go out only when bypass_spa_alarm_tables
                                ' is False. The channel test setup table has its data_value column
                                ' passed through unicodeEncodeDataColumn before sending.
                                If update_dataset.Tables(0).Rows.Count > 0 Then
                                    If changed_datatable.TableName = "q_belmemex_spa_alarm_reg" Or changed_datatable.TableName = "q_belmemex_spa_peak" Then 'Future we want to remove the delete when the peaks are set to use ordering sequence as key again.  IT hasn't been tested.
                                        If bypass_spa_alarm_tables = False Then
                                            updateDB("update_" & changed_datatable.TableName, update_dataset, update_gmt_last_updated, True, selected_site, True)
                                        End If
                                    Else
                                        If changed_datatable.TableName = "belmemex_test_event_channel_test_setup" Then
                                            unicodeEncodeDataColumn(update_dataset, "data_value")
                                        End If
                                        updateDB("update_" & changed_datatable.TableName, update_dataset, update_gmt_last_updated, True, selected_site, True)
                                    End If
                                End If
                            Catch ex As Exception
                                If post_error Is Nothing Then post_error = ex
                            End Try
                        End If
                    Next
                End If
                If post_error IsNot Nothing Then Throw post_error
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Deletes stored alarm registrations that no longer appear in the incoming table. The
        ''' stored rows for the asset, test type and section are loaded with getSpaAlarmReg, and
        ''' every row whose ordering_seq also appears in incoming_datatable is dropped from that
        ''' loaded set. Whatever is left is passed to removeSpaAlarmReg. For example, stored
        ''' ordering_seq 1, 2, 3 against incoming 1 and 3 leaves only 2 to delete. Any table other
        ''' than q_belmemex_spa_alarm_reg is ignored.
        ''' </summary>
        Public Sub removeDeletedAlarms(ByVal incoming_datatable As DataTable, ByVal asset_uuid As String, ByVal test_type_id As String, ByVal belmemex_as_sect_id As String)
            If incoming_datatable.TableName = "q_belmemex_spa_alarm_reg" Then
                Dim spa_alarm_reg_to_delete As New DataSet
                spa_alarm_reg_to_delete = getSpaAlarmReg("", asset_uuid, test_type_id, belmemex_as_sect_id)
                Dim dr() As DataRow = spa_alarm_reg_to_delete.Tables(0).Select("", "ordering_seq asc")
                ' dr is a separate array, so removing rows from the table while looping does not
                ' shift the indexes still to be visited. Here the ordering_seq value is quoted in
                ' the filter.
                For i = dr.Length - 1 To 0 Step -1
                    Dim drqo() As DataRow = incoming_datatable.Select("ordering_seq='" & dr(i).Item("ordering_seq").ToString & "'")
                    If drqo.Length > 0 Then
                        spa_alarm_reg_to_delete.Tables(0).Rows.Remove(dr(i))
                    End If
                Next
                ' Nothing is sent when every stored row is still present in the incoming table.
                If spa_alarm_reg_to_delete.Tables(0).Rows.Count > 0 Then
                    removeSpaAlarmReg(spa_alarm_reg_to_delete)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Sends one alarm or peak table through the updateSpaAlarmRegOrPeak interface. GetChanges
        ''' only decides whether there is anything to send; once there is, every row of table_name
        ''' goes into the payload, not just the changed ones. The tableName input maps
        ''' q_belmemex_spa_alarm_reg to spa_alarm_reg and q_belmemex_spa_peak to BelmeMex_spa_peak;
        ''' any other name leaves it empty.
        ''' </summary>
        Public Sub postAlarmOrPeakChanges(ByVal table_name As String, ByVal dataset_to_update As DataSet, ByVal active_site_code As String)
            If Not General.isValidDataset(dataset_to_update) Then Exit Sub

            Dim new_dataset As DataSet = dataset_to_update.GetChanges()
            If Not General.isValidDataset(new_dataset) Then Exit Sub
            If dataset_to_update.Tables(table_name).Rows.Count = 0 Then Exit Sub

            ' With a local database the stamp uses EnterpriseId and the license serial number;
            ' otherwise only active_site_code is supplied. The returned dataset replaces
            ' dataset_to_update before booleans are turned into integers.
            If HasLocalDB() Then
                dataset_to_update = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_update, EnterpriseId(), _licensing.SerialNumber)
            Else
                dataset_to_update = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_update, Nothing, Nothing, active_site_code)
            End If

            convertBooleanToInt(dataset_to_update)

            Dim sp_table_name As String = ""
            Select Case table_name
                Case "q_belmemex_spa_alarm_reg"
                    sp_table_name = "spa_alarm_reg"
                Case "q_belmemex_spa_peak"
                    sp_table_name = "BelmeMex_spa_peak"
            End Select


            Dim interface_name = "updateSpaAlarmRegOrPeak"
            Dim InputList1() As String = {"sConnectToken", "tableName"}
            Dim ValueList1() As String = {_connectToken.GetSqlAuthenticationConnectionString(), sp_table_name}
            Dim cmdTxt As XmlDocument = buildInterfaceReqXML("belmemex_interface", interface_name, InputList1, ValueList1)

            '---------------------------------------------------------------
            Dim ds As New DataSet
            ds = General.copyTableToNewDataset(dataset_to_update.Tables(table_name), "NewDataSet")

            ' The table travels as the XML of a dataset named NewDataSet, attached as the data
            ' node under updateSpaAlarmRegOrPeak_req.
            buildNode(cmdTxt, interface_name & "_req", "data", ds.GetXml)


            '----------------------------------------------------------------
            Dim returnVal As String
            Try
                ' The same request goes either through the SOAP client or straight to _PDS. In
                ' both cases the reply's inner XML goes to checkForWebServicesReturnValues and
                ' checkReturnStatus, and any exception from the call or the checks is rethrown to
                ' the caller.
                If _connectToken.isWebServices Then
                    returnVal = _ISOAP.runSoapInterface("updateSpaAlarmRegOrPeak", cmdTxt, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    returnVal = _PDS.updateSpaAlarmRegOrPeak(cmdTxt).InnerXml
                End If
                checkForWebServicesReturnValues(returnVal)
                checkReturnStatus(returnVal)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Shared sender for most edits here. By default it keeps only the rows GetChanges returns,
        ''' stamps last-update information, marks the data pending for a local field tester and
        ''' converts booleans to integers. It then wraps dataset_to_update.GetXml in a request whose
        ''' name and "interface" input are both interface_name. Nothing is sent when no valid
        ''' dataset is left.
        ''' </summary>
        Public Sub updateDB(ByVal interface_name As String, ByVal dataset_to_update As DataSet, Optional ByVal assign_update_info As Boolean = True, Optional ByVal assign_pending_info As Boolean = True, Optional ByVal site_code As String = "", Optional ByVal update_new_data_only As Boolean = True)
            If Not General.isValidDataset(dataset_to_update) Then Exit Sub
            If update_new_data_only = True Then
                dataset_to_update = dataset_to_update.GetChanges()
            End If

            If assign_update_info = True Then
                If HasLocalDB() Then
                    dataset_to_update = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_update, EnterpriseId, _licensing.SerialNumber)
                Else
                    dataset_to_update = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_update, Nothing, Nothing, site_code)
                End If
            End If

            ' Checked again after the change filter and stamping, because the filter may leave
            ' nothing to send.
            If Not General.isValidDataset(dataset_to_update) Then Exit Sub

            ' Pending marking applies only for a local field tester when assign_pending_info is
            ' True. It is skipped when the first asset row already has lc_ispending "1" or
            ' bypassLCPending is set; otherwise setPending is called with 2.
            If isFieldTesterLocal() And assign_pending_info = True Then
                Dim bcheck As Boolean = True
                If dataset_to_update.Tables.Contains("asset") Then
                    With dataset_to_update.Tables("asset")
                        If .Rows.Count > 0 Then
                            If .Rows(0).Item("lc_ispending") = "1" Then
                                bcheck = False
                            End If
                        End If
                    End With
                End If
                If bcheck = True And Not bypassLCPending Then
                    setPending(dataset_to_update, 2)
                End If
            End If


            convertBooleanToInt(dataset_to_update)

            Dim InputList1() As String = {"interface", "sConnectToken"}
            Dim ValueList1() As String = {interface_name, _connectToken.GetSqlAuthenticationConnectionString()}
            Dim cmdTxt As XmlDocument = buildInterfaceReqXML("belmemex_interface", interface_name, InputList1, ValueList1)

            buildNode(cmdTxt, interface_name & "_req", "data", dataset_to_update.GetXml)

            Dim returnVal As String
            Try
                ' Routed the same way as in postAlarmOrPeakChanges, through SOAP or _PDS, with the
                ' reply checked the same way.
                If _connectToken.isWebServices Then
                    returnVal = _ISOAP.runSoapInterface("updateDB", cmdTxt, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    returnVal = _PDS.updateDB(cmdTxt).InnerXml
                End If
                checkForWebServicesReturnValues(returnVal)
                checkReturnStatus(returnVal)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' The whole dataset is handed over; updateDB then keeps only the changed rows and stamps
        ''' update and pending information. A failure is shown through DisplayError and reported as
        ''' False rather than thrown.
        ''' </summary>
        Public Function editAgent(ByRef agent_dataset As DataSet, ByVal selected_site As String) As Boolean
            editAgent = False
            Dim edit_dataset As DataSet = agent_dataset

            Try
                updateDB("editAgent", edit_dataset, , , selected_site)
                editAgent = True
            Catch ex As Exception
                DisplayError(ex, "Error pdo 9767")
            End Try
            Return editAgent

        End Function

        ''' <summary>
        ''' Only modified rows are sent, so added or deleted rows are ignored. Any exception is
        ''' swallowed without display and gives False.
        ''' </summary>
        Public Function editAgentOnSite(ByRef agent_on_site_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
            editAgentOnSite = False
            Dim edit_dataset As DataSet = agent_on_site_dataset.GetChanges(DataRowState.Modified)

            Try
                updateDB("editAgentOnSite", edit_dataset, , , selected_site)
                editAgentOnSite = True
            Catch ex As Exception
                editAgentOnSite = False
            End Try

        End Function

        ''' <summary>
        ''' Works like editAgentOnSite, except that updateDB applies neither update stamping nor
        ''' pending marking.
        ''' </summary>
        Public Function editAgentInfo(ByRef agent_info_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
            editAgentInfo = False
            Dim edit_dataset As DataSet = agent_info_dataset.GetChanges(DataRowState.Modified)

            Try
                updateDB("editAgentInfo", edit_dataset, False, False, selected_site)
                editAgentInfo = True
            Catch ex As Exception
                editAgentInfo = False
            End Try

        End Function


        ''' <summary>
        ''' The rights column of the modified rows goes through encryptDataColumn before sending.
        ''' Errors are displayed and give False.
        ''' </summary>
        Public Function editAgentGroup(ByRef agent_group_dataset As DataSet, ByVal selected_site As String) As Boolean
            editAgentGroup = False

            Dim edit_dataset As DataSet = agent_group_dataset.GetChanges(DataRowState.Modified)
            Try
                encryptDataColumn(edit_dataset, "rights")
                updateDB("editAgentGroup", edit_dataset, , , selected_site)
                editAgentGroup = True
            Catch ex As Exception
                DisplayError(ex, "Error pdo 9875")
                editAgentGroup = False
            End Try

        End Function

        ''' <summary>
        ''' edit_dataset is the same object as agent_group_dataset, so rights is encrypted in the
        ''' caller's dataset. return_dataset is passed through to insertIntoDB, whose result becomes
        ''' the return value.
        ''' </summary>
        Public Function createAgentGroup(ByRef agent_group_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean
            createAgentGroup = False

            Dim edit_dataset As DataSet = agent_group_dataset
            Try
                encryptDataColumn(edit_dataset, "rights")
                createAgentGroup = insertIntoDB("createAgentGroup", edit_dataset, return_dataset, , , , 1, selected_site)
            Catch ex As Exception
                DisplayError(ex, "Error pdo 9896")
                createAgentGroup = False
            End Try

        End Function

        ''' <summary>
        ''' Removes a group in dependency order: agent memberships first, then site links, then the
        ''' group row itself. Each step ends the method with False if it fails or throws, so the
        ''' group row is removed only after the link removals that ran have succeeded. The result is
        ''' that of the last removal that ran; if none ran, it stays False.
        ''' </summary>
        Public Function removeAgentGroup(ByVal agent_group_id As String) As Boolean
            removeAgentGroup = False

            Dim agent_group_list As DataSet = getAgentGroupList(agent_group_id)
            Dim agent_group_on_site_list As DataSet = getAgentGroupOnSiteList("", agent_group_id)
            Dim agent_on_group_list As DataSet = getAgentOnGroupList("", "", "", agent_group_id)

            ' A group lookup that yields no valid dataset returns False before anything is
            ' removed.
            If Not isValidDataset(agent_group_list) Then Return False 'If there are no records in the agent_list then can proceed.  
            'Remove the agents first
            Try
                If agent_on_group_list Is Nothing = False Then
                    If agent_on_group_list.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
                        removeAgentGroup = removeAgentOnGroup(agent_on_group_list) 'If there are associated agents on group we will remove those records.
                        If Not removeAgentGroup Then Exit Function
                    End If
                End If
            Catch ex As Exception
                removeAgentGroup = False
                Exit Function
            End Try
            'Remove the group assocation on site.
            Try
                If agent_group_on_site_list Is Nothing = False Then
                    If agent_group_on_site_list.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then
                        removeAgentGroup = removeAgentGroupOnSite(agent_group_on_site_list) 'If there are associated sites on group we will remove those records.
                        If Not removeAgentGroup Then Exit Function
                    End If
                End If
            Catch ex As Exception
                removeAgentGroup = False
                Exit Function
            End Try
            'Remove the group.
            Try
                If agent_group_list Is Nothing = False Then
                    If agent_group_list.Tables("q_belmemex_agent_group_list").Rows.Count > 0 Then
                        removeAgentGroup = removeFromDB("removeAgentGroup", agent_group_list)
                    End If
                End If
            Catch ex As Exception
                removeAgentGroup = False
            End Try

        End Function


        ''' <summary>
        ''' Renames as_num_data and as_chr_data on the caller's dataset to asset_num_data and
        ''' asset_chr_data. It then sends asset, asset_num_data and asset_chr_data in that order,
        ''' each as "update_" plus its name. With update_new_data_only False every row is copied and
        ''' updateDB is told not to filter. Exceptions are rethrown, so the method returns True
        ''' whenever it returns at all.
        ''' </summary>
        Public Function editAsset(ByVal asset_dataset As DataSet, Optional ByVal selected_site As String = "", Optional ByVal update_gmt_last_updated As Boolean = True, Optional ByVal update_new_data_only As Boolean = True) As Boolean
            If asset_dataset.Tables.Contains("as_num_data") Then
                asset_dataset.Tables("as_num_data").TableName = "asset_num_data"
            End If
            If asset_dataset.Tables.Contains("as_chr_data") Then
                asset_dataset.Tables("as_chr_data").TableName = "asset_chr_data"
            End If
            Try
                Dim update_dataset As DataSet
                Dim update_table_name As String
                Dim table_list() As String = {"asset", "asset_num_data", "asset_chr_data"}
                For Each datatable_name As String In table_list
                    update_table_name = "update_" & datatable_name
                    If update_new_data_only Then
                        update_dataset = copyTableChangesToNewDataset(asset_dataset.Tables(datatable_name), update_table_name)
                    Else
                        update_dataset = copyTableToNewDataset(asset_dataset.Tables(datatable_name), update_table_name)
                    End If
                    ' A copy with no tables means there is nothing to send for that table, and it
                    ' is skipped.
                    If update_dataset.Tables.Count > 0 Then
                        updateDB(update_table_name, update_dataset, update_gmt_last_updated, , selected_site, update_new_data_only)
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Prepares the segment dataset and sends each table separately. The segment_rt_dv table is
        ''' folded into the first config row as XML, a first config row without user_tag_ident is
        ''' dropped, and otherwise data_value is encrypted. Non-config tables are updated with their
        ''' changes. The config table is inserted through createSegmentRTConfigs or updated,
        ''' depending on what getSegmentRTConfigs reports. Any exception gives False.
        ''' </summary>
        Public Function editSegment(ByRef segment_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
            Dim change_dataset As DataSet = segment_dataset.GetChanges(DataRowState.Modified)
            Dim bResult As Boolean = False
            Try
                If segment_dataset.Tables.Contains("segment_rt_dv") Then
                    If segment_dataset.Tables("segment_rt_configs").Rows.Count > 0 Then
                        'data value is moved to the segment_rt_config table for this revision
                        Dim tmp_dataset As New DataSet("segment_rt_dv_template")
                        tmp_dataset.Tables.Add(segment_dataset.Tables("segment_rt_dv").Copy)

                        'this is a parent_child setup.  If that design changes then this code needs to change.  
                        With segment_dataset.Tables("segment_rt_configs")
                            ' The whole segment_rt_dv table is serialised inside a dataset named
                            ' segment_rt_dv_template and stored in the first config row only. The
                            ' swap through data_value_tmp gives data_value a fresh column, so
                            ' every other config row ends with no value there.
                            .Columns.Add("data_value_tmp")
                            .Rows(0).Item("data_value_tmp") = tmp_dataset.GetXml
                            .Columns.Remove("data_value")
                            .Columns("data_value_tmp").ColumnName = "data_value"
                        End With
                    End If
                    ' segment_rt_dv is removed whether or not it was folded in, so it is never
                    ' sent as a table of its own.
                    segment_dataset.Tables.Remove("segment_rt_dv")
                End If

                If isValidDataset(segment_dataset) Then
                    If segment_dataset.Tables.Contains("segment_rt_configs") Then
                        If segment_dataset.Tables("segment_rt_configs").Rows.Count > 0 Then
                            'if any user configs should be removed from the collection then this code should be removed.
                            If segment_dataset.Tables("segment_rt_configs").Rows(0).Item("user_tag_ident") Is System.DBNull.Value Then
                                ' A first config row whose user_tag_ident is null or empty is
                                ' removed. AcceptChanges then clears the change state of the rows
                                ' left, so they no longer count as changes when copied below.
                                segment_dataset.Tables("segment_rt_configs").Rows.RemoveAt(0)
                                segment_dataset.Tables("segment_rt_configs").AcceptChanges()
                            Else
                                If segment_dataset.Tables("segment_rt_configs").Rows(0).Item("user_tag_ident") = "" Then
                                    segment_dataset.Tables("segment_rt_configs").Rows.RemoveAt(0)
                                    segment_dataset.Tables("segment_rt_configs").AcceptChanges()
                                Else
                                    ' data_value is encrypted only when the first row carries a
                                    ' user tag, and only in segment_rt_configs.
                                    encryptDataColumn(segment_dataset, "data_value", "segment_rt_configs")
                                End If
                            End If
                        End If
                    End If
                End If


                Dim update_dataset As DataSet
                Dim update_table_name As String
                ' Site and uuid are read from the first row of the first table, so that table must
                ' hold a row. A null segment_site fails the string conversion and ends in False.
                Dim segment_site As String = segment_dataset.Tables(0).Rows(0).Item("segment_site")
                Dim segment_uuid As String = segment_dataset.Tables(0).Rows(0).Item("segment_uuid").ToString
                For Each data_table As DataTable In segment_dataset.Tables
                    update_table_name = "update_" & data_table.TableName
                    If data_table.TableName.ToLower <> "segment_rt_configs" Then
                        update_dataset = copyTableChangesToNewDataset(data_table, update_table_name)
                        If update_dataset.Tables.Count > 0 Then
                            updateDB(update_table_name, update_dataset)
                        End If
                    Else
                        If data_table.Rows.Count > 0 Then
                            'for config the data from this rev is going to be held and populated by the user.  
                            'if this application is different then this code would need to change.
                            Dim config_dataset As New DataSet
                            Dim recs As String = "0"
                            ' recs starts as "0". If it is still "0" after the lookup, the config
                            ' row gets this segment's uuid and is inserted; otherwise it is sent
                            ' as an update. Only this insert passes selected_site, and a Nothing
                            ' result skips the config table.
                            config_dataset = getSegmentRTConfigs(segment_site, segment_uuid, , recs)
                            If Not config_dataset Is Nothing Then
                                If recs = "0" Then 'there are no configs in the user's hand held
                                    update_table_name = "insert_" & data_table.TableName
                                    data_table.Rows(0).Item("segment_uuid") = segment_uuid
                                    update_dataset = copyTableChangesToNewDataset(data_table, update_table_name)
                                    insertIntoDB("createSegmentRTConfigs", update_dataset, site_code:=selected_site)
                                Else
                                    update_dataset = copyTableChangesToNewDataset(data_table, update_table_name)
                                    If update_dataset.Tables.Count > 0 Then
                                        updateDB(update_table_name, update_dataset)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                bResult = True
            Catch ex As Exception
                bResult = False
            End Try
            Return bResult
        End Function

        ''' <summary>
        ''' Renames the caller's dataset to update_site and sends it whole; updateDB keeps only
        ''' changed rows. Any exception gives False.
        ''' </summary>
        Public Function editSite(ByRef site_dataset As DataSet, ByVal selected_site As String) As Boolean
            Dim edit_pds As DataSet = site_dataset.GetChanges(DataRowState.Modified)
            Dim bResult As Boolean = False

            Try
                site_dataset.DataSetName = "update_site"
                updateDB("editSite", site_dataset, , , selected_site)
                bResult = True
            Catch ex As Exception
                bResult = False
            End Try
            Return bResult
        End Function

        ''' <summary>
        ''' Sends only modified rows, naming the copy "update_" plus the lowercased first table
        ''' name, e.g. Units becomes update_units. No update stamping or pending marking is applied.
        ''' With no modified rows nothing is sent and the result is still True.
        ''' </summary>
        Public Function editTableData(ByRef table_dataset As DataSet) As Boolean
            Dim edit_pds As DataSet = table_dataset.GetChanges(DataRowState.Modified)
            Dim bResult As Boolean = False
            Try
                If Not edit_pds Is Nothing Then
                    edit_pds.DataSetName = "update_" & table_dataset.Tables(0).TableName.ToLower
                    updateDB("editTableData", edit_pds, False, False, , True)
                End If
                bResult = True
            Catch ex As Exception
                bResult = False
            End Try
            Return bResult
        End Function

        ''' <summary>
        ''' Returns False without sending when there are no modified rows; otherwise the result
        ''' shows whether updateDB threw.
        ''' </summary>
        Public Function editAssetAA(ByRef asset_aa_dataset As DataSet, ByVal selected_site As String) As Boolean
            Dim bResult As Boolean = False
            Dim edit_pds As DataSet = asset_aa_dataset.GetChanges(DataRowState.Modified)
            If Not isValidDataset(edit_pds) Then Return bResult

            Try
                updateDB("editAssetAA", edit_pds, , , selected_site)
                bResult = True
            Catch ex As Exception
                bResult = False
            End Try
            Return bResult
        End Function


        ''' <summary>
        ''' Sends the changes of model, model_num_data and model_chr_data in that order, each as
        ''' "update_" plus its name. An exception stops the remaining tables and is rethrown, so
        ''' False is never returned.
        ''' </summary>
        Public Function editModel(ByVal model_dataset As DataSet, ByVal selected_site As String) As Boolean
            Dim change_dataset As DataSet = model_dataset.GetChanges(DataRowState.Modified)
            Dim bResult As Boolean = False
            Try
                Dim update_dataset As DataSet
                Dim update_table_name As String
                Dim table_list() As String = {"model", "model_num_data", "model_chr_data"}
                For Each datatable_name As String In table_list
                    update_table_name = "update_" & datatable_name
                    update_dataset = copyTableChangesToNewDataset(model_dataset.Tables(datatable_name), update_table_name)
                    If update_dataset.Tables.Count > 0 Then
                        updateDB(update_table_name, update_dataset, , , selected_site)
                    End If
                Next
                bResult = True
            Catch ex As Exception
                Throw ex
            End Try
            Return bResult
        End Function

    End Class
End Namespace
