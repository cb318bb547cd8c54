Imports System.Data.SqlClient
Imports System.IO
Imports belmemex.util
Imports System.Text

Partial Public Class clsImportExport
    Private Sub insertEACAgent(ByVal eac_agent_file_path As String, ByVal gmt_event As String)
        If System.IO.File.Exists(eac_agent_file_path) Then
            Dim eac_agent_ds As DataSet = New DataSet
            eac_agent_ds.ReadXmlSchema(eac_agent_file_path)
            eac_agent_ds.ReadXml(eac_agent_file_path.Replace(".pdd", ".pdx"))

            setUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, eac_agent_ds)
            Dim current_agent_ds As DataSet = _pdo.getTableDataList("eac_agent", False, "")
            For i As Integer = eac_agent_ds.Tables("eac_agent").Rows.Count - 1 To 0 Step -1
                Dim dRow As DataRow = eac_agent_ds.Tables("eac_agent").Rows(i)
                Dim existingAgents() As DataRow = current_agent_ds.Tables(0).Select("agent_uuid = '" & dRow("agent_uuid").ToString & "'")
                If existingAgents.Length > 0 Then
                    eac_agent_ds.Tables("eac_agent").Rows.RemoveAt(i)
                End If
            Next
            If eac_agent_ds.Tables("eac_agent").Rows.Count > 0 Then
                For Each dRow As DataRow In eac_agent_ds.Tables("eac_agent").Rows
                    dRow("rstat_type_code") = 2
                Next
                eac_agent_ds.DataSetName = "insert_eac_agent"
                eac_agent_ds.Tables("eac_agent").TableName = "q_belmemex_eac_agent"
                _pdo.createEACAgent(eac_agent_ds)
            End If
        End If
    End Sub
    Private Sub insertAssetOnSegment( _
                                    ByVal segment_site As String, _
                                    ByVal segment_uuid As String, _
                                    ByVal asset_org_site As String, _
                                    ByVal asset_uuid As String, _
                                    ByVal session_id As Integer, _
                                    ByVal gmt_event As String)

        Dim ordering_seq As Integer

        Dim asset_segment_ds As DataSet = _pdo.getAssetsOnSegmentList(segment_site, segment_uuid)
        Dim number_of_asset_segments As Integer = asset_segment_ds.Tables(0).Rows.Count
        If number_of_asset_segments < 1 Then
            ordering_seq = 1
        Else
            ordering_seq = asset_segment_ds.Tables(0).Rows(number_of_asset_segments - 1)("ordering_seq") + 1
        End If

        Dim insert_segment_asset_ds As DataSet = _pdo.getTableDataList("asset_on_segment", False, "where 1 = 0")
        Dim insert_segment_asset_dr As DataRow

        insert_segment_asset_dr = insert_segment_asset_ds.Tables("asset_on_segment").NewRow

        insert_segment_asset_dr("asset_org_site") = asset_org_site
        insert_segment_asset_dr("asset_UUID") = asset_uuid
        insert_segment_asset_dr("segment_site") = segment_site
        insert_segment_asset_dr("segment_uuid") = segment_uuid
        insert_segment_asset_dr("installed_by_agent_site") = _ui.activeselection.agent.agent_org_site
        insert_segment_asset_dr("installed_by_agent_uuid") = _ui.activeselection.agent.agent_uuid
        insert_segment_asset_dr("gmt_installed") = gmt_event
        insert_segment_asset_dr("lc_ordering_seq") = ordering_seq
        insert_segment_asset_dr("lc_session_id") = session_id
        insert_segment_asset_dr("lc_status") = 1
        insert_segment_asset_dr("lc_install_status_id") = 1
        insert_segment_asset_dr("rstat_type_code") = 1
        insert_segment_asset_dr("lc_ispending") = 0

        insert_segment_asset_ds.Tables("asset_on_segment").Rows.Add(insert_segment_asset_dr)
        _pdo.insertRawAsset(insert_segment_asset_ds)
    End Sub
    Private Sub importAgent(ByVal pdd_agent_path As String, ByVal import_message_dataset As DataSet, ByVal gmt_event As String)
        If System.IO.File.Exists(pdd_agent_path) Then
            Dim agent_dataset As DataSet = New DataSet
            agent_dataset.ReadXmlSchema(pdd_agent_path)
            agent_dataset.ReadXml(pdd_agent_path.Replace(".pdd", ".pdx"))
            updateAgentUUIDOnAgentTable(agent_dataset)
            consolidateAgentsAndMessageAgentTables(agent_dataset, import_message_dataset, gmt_event)
            setUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, agent_dataset)

            insertAgent(agent_dataset)
        End If
    End Sub
    Private Sub insertAgent(ByVal agent_dataset As DataSet)
        Dim insert_agent_dataset As New DataSet
        Dim current_agent_dataset As New DataSet
        Dim password_protected_agent_dataset As New DataSet
        Try

            Dim agent_id_list As String = ""
            Dim agent_uuid_string As String = ""

            password_protected_agent_dataset = agent_dataset.Copy
            For i As Integer = password_protected_agent_dataset.Tables("belmemex_agent").Rows.Count - 1 To 0 Step -1
                Dim dRow As DataRow = password_protected_agent_dataset.Tables("belmemex_agent").Rows(i)
                If Not String.IsNullOrEmpty(dRow("agent_uuid").ToString) Then
                    agent_uuid_string = agent_uuid_string & "'" & dRow("agent_uuid").ToString.Replace("'", "''") & "',"
                End If
                If password_protected_agent_dataset.Tables("belmemex_agent").Columns.Contains("agent_id") Then
                    If Not String.IsNullOrEmpty(dRow("agent_id").ToString) Then
                        Dim agent_id_value As Long
                        If Long.TryParse(dRow("agent_id").ToString, agent_id_value) Then
                            agent_id_list = agent_id_list & agent_id_value.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                        End If
                    End If
                End If

            Next
            If agent_id_list.EndsWith(",") Then
                agent_id_list = agent_id_list.Substring(0, agent_id_list.Length - 1)
            End If

            If agent_uuid_string.EndsWith(",") Then
                agent_uuid_string = agent_uuid_string.Substring(0, agent_uuid_string.Length - 1)
            End If

            current_agent_dataset = _pdo.getBelmeMexAgentListMinimalInfo(agent_uuid_string, agent_id_list)
            For i As Integer = password_protected_agent_dataset.Tables("belmemex_agent").Rows.Count - 1 To 0 Step -1
                Dim dRow As DataRow = password_protected_agent_dataset.Tables("belmemex_agent").Rows(i)
                Dim existingAgents() As DataRow = current_agent_dataset.Tables(0).Select("agent_uuid = '" & dRow("agent_uuid").ToString & "'")
                If existingAgents.Length > 0 Then
                    password_protected_agent_dataset.Tables("belmemex_agent").Rows.RemoveAt(i)
                End If
            Next


            If password_protected_agent_dataset.Tables("belmemex_agent").Rows.Count > 0 Then
                insert_agent_dataset = Global.belmemex.util.General.copyTableToNewDataset(password_protected_agent_dataset.Tables("belmemex_agent"), "insert_import_belmemex_agent")
                If insert_agent_dataset.Tables("belmemex_agent").Columns.Contains("data_value") Then
                    insert_agent_dataset.Tables("belmemex_agent").Columns.Remove("data_value")
                End If
                insert_agent_dataset.Tables("belmemex_agent").Columns.Add("data_value")
                insert_agent_dataset.AcceptChanges()
                For Each agent_row As DataRow In insert_agent_dataset.Tables("belmemex_agent").Rows
                    agent_row("rstat_type_code") = 2
                    If agent_row("password") IsNot DBNull.Value Then
                        If Not (agent_row("password") = "") Then
                            Dim password_work As String = ""
                            Dim password As String = agent_row("password")
                            If password = "" Then

                            Else
                                Try
                                    Dim password_encoded_byte_array() As Byte = System.Convert.FromBase64String(password)
                                    Dim is_valid As Boolean = Global.belmemex.util.General.getEncodedXMLFile(password_encoded_byte_array, password_work)
                                    If is_valid Then
                                        agent_row("password") = password_work
                                    End If
                                Catch ex As Exception

                                    If ex.Message.ToLower.Contains("invalid length for a base-64 char array or string") Or ex.Message.ToLower.Contains("illegal character among the padding characters") Then
                                        agent_row("password") = password
                                    Else
                                        agent_row("password") = ""
                                    End If


                                End Try
                            End If
                        End If
                    End If

                    Dim current_utc_time As DateTime
                    current_utc_time = DateTime.Now
                    current_utc_time = current_utc_time.ToUniversalTime
                    Dim pwd_time As String = current_utc_time.ToString("s") & ".000000000"

                    Dim password_info_ds As DataSet = New DataSet("data_info")
                    Dim password_info_table As DataTable = New DataTable("password_info")
                    password_info_table.Columns.Add("last_updated_gmt")
                    password_info_ds.Tables.Add(password_info_table)
                    password_info_ds.AcceptChanges()
                    Dim password_info_row As DataRow = password_info_ds.Tables("password_info").NewRow
                    password_info_row("last_updated_gmt") = pwd_time
                    password_info_ds.Tables("password_info").Rows.Add(password_info_row)
                    agent_row("data_value") = password_info_ds.GetXml
                Next
                _pdo.createBelmeMexAgent(insert_agent_dataset, , , _ui.activeSelection.site.site_code, 2)
            End If

            current_agent_dataset = New DataSet
            Dim agent_select As String = "("
            If agent_uuid_string <> "" Then
                agent_select = agent_select & "agent.agent_uuid in (" & agent_uuid_string & ") "
                If Not (agent_id_list = "") Then
                    agent_select = agent_select & " or "
                End If
            End If

            If agent_id_list <> "" Then
                agent_select = agent_select & "agent.agent_id in (" & agent_id_list & ") "
            End If

            agent_select = agent_select & ")"
            If agent_select <> "()" Then
                agent_select = "where " & agent_select

            End If
            current_agent_dataset = _pdo.getTableDataList("agent", False, agent_select)

            For i As Integer = agent_dataset.Tables("agent").Rows.Count - 1 To 0 Step -1
                Dim dRow As DataRow = agent_dataset.Tables("agent").Rows(i)
                Dim existingAgents() As DataRow = current_agent_dataset.Tables(0).Select("agent_uuid = '" & dRow("agent_uuid").ToString & "'")
                If existingAgents.Length > 0 Then
                    agent_dataset.Tables("agent").Rows.RemoveAt(i)
                End If
            Next

            If agent_dataset.Tables("agent").Rows.Count > 0 Then
                insert_agent_dataset = New DataSet
                insert_agent_dataset = Global.belmemex.util.General.copyTableToNewDataset(agent_dataset.Tables("agent"), "insert_agent")
                insert_agent_dataset.Tables(0).TableName = "q_belmemex_agent_list"
                _pdo.createAgent(insert_agent_dataset, , , _ui.activeSelection.site.site_code, 2)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub insertProbe(ByVal probe_pdd_file_path As String, ByVal gmt_event As String)
        If System.IO.File.Exists(probe_pdd_file_path) Then
            Dim probe_file_dataset As DataSet = New DataSet
            Dim current_probe_dataset As DataSet = New DataSet
            Dim schemaChanged As Boolean = False

            probe_file_dataset.ReadXmlSchema(probe_pdd_file_path)
            probe_file_dataset.ReadXml(probe_pdd_file_path.Replace(".pdd", ".pdx"))
            setUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, probe_file_dataset)
            current_probe_dataset = _pdo.getTestProbeDataset

            Dim existingProbes() As DataRow

            For i As Integer = probe_file_dataset.Tables("ref_BelmeMex_probes").Rows.Count - 1 To 0 Step -1
                Dim dRow As DataRow = probe_file_dataset.Tables("ref_BelmeMex_probes").Rows(i)
                existingProbes = current_probe_dataset.Tables(0).Select("probe_id = " & dRow("probe_id"))
                If existingProbes.Length > 0 Then
                    probe_file_dataset.Tables("ref_BelmeMex_probes").Rows.RemoveAt(i)
                End If
            Next


            If probe_file_dataset.Tables("ref_BelmeMex_probes").Rows.Count > 0 Then
                Dim insert_probe_ds As DataSet = New DataSet
                schemaChanged = _pdo.createProbe(probe_file_dataset, insert_probe_ds, _ui.activeSelection.site.site_code)
            End If
        End If
    End Sub
    Private Sub getExportTest( _
                                ByRef return_test_dataset As DataSet, _
                                ByRef test_event_row As DataRow _
        )
        return_test_dataset = _pdo.getTestExportDataSet(test_event_row("asset_org_site"), _
                                              test_event_row("asset_UUID").ToString, _
                                              test_event_row("belmemex_as_sect_id"), _
                                              test_event_row("test_type_id"), _
                                              test_event_row("gmt_event"), , , , , False)
    End Sub
    Private Sub getExportAlarmReg(ByRef alarm_reg_dataset As DataSet, _
                                  ByVal asset_org_site As String, _
                                  ByVal asset_uuid As String)
        alarm_reg_dataset = _pdo.getSpaAlarmReg(asset_org_site, asset_uuid)
        alarm_reg_dataset.Tables(0).TableName = "spa_alarm_reg"
    End Sub
    Private Sub getExportAssetSite( _
                                  ByRef site_dataset As DataSet, _
                                  ByVal asset_org_site As String)
        site_dataset = _pdo.getSitesList(asset_org_site)
        site_dataset.Tables(0).TableName = "site"
    End Sub
    Private Sub getExportDBEnterprise( _
                                  ByRef enterprise_dataset As DataSet, _
                                  ByRef enterprise_id As Int32)
        enterprise_dataset = _pdo.getEnterpriseList(enterprise_id)
        enterprise_dataset.Tables(0).TableName = "enterprise"
    End Sub

End Class
