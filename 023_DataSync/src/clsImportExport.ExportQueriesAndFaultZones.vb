' Gathers the related records an asset export needs and reshapes them for export. Agents come from
' the rows being exported, then each agent's related agent-list rows, its sites and those sites'
' enterprises; asset, message and probe data are loaded per asset. Query-named tables are renamed
' to export names. Each lookup first checks whether a row is already loaded so that repeated keys
' cause one fetch. Agent rows must be loaded before the site and related-agent steps, because both
' read the "agent" table. Fault zones are written to XML with a schema file next to them, and
' stored Win32 colours can be rewritten as "R,G,B" text.
Imports System.IO
Imports belmemex.util

Partial Public Class clsImportExport

    ''' <summary>
    ''' When data_dataset is Nothing, only the active selection's agent is loaded, and it replaces
    ''' agent_dataset. Otherwise each valid agent_uuid in table_name is fetched and merged in. A
    ''' dataset whose table has zero rows leaves agent_dataset as it was.
    ''' </summary>
    Private Sub getExportAgent(ByRef agent_dataset As DataSet, ByRef data_dataset As DataSet, table_name As String)
        Dim filter As String = ""
        Dim useAssetImportT As Boolean = False
        If data_dataset Is Nothing Then
            useAssetImportT = True
        ElseIf data_dataset.Tables(table_name).Rows.Count > 0 Then
            useAssetImportT = False
        End If

        If Not (useAssetImportT) Then
            For Each drow As DataRow In data_dataset.Tables(table_name).Rows
                Try
                    Dim uuid As Guid
                    ' Values that do not parse as a GUID are skipped without error.
                    If Guid.TryParse(drow("agent_uuid").ToString, uuid) Then
                        filter = "agent_uuid = '" & drow("agent_uuid").ToString & "'"
                        ' The first fetch creates the "agent" table, so the Select below finds
                        ' that row at once and no second query is made for it.
                        If agent_dataset.Tables.Count = 0 Then
                            agent_dataset = _pdo.getTableDataList("agent", False, "where " & filter)
                        End If
                        Dim rows As DataRow() = agent_dataset.Tables("agent").Select(filter)
                        ' Only uuids not already present are fetched, so an agent repeated across
                        ' many rows is queried once.
                        If rows.Length = 0 Then
                            Dim t As DataSet = _pdo.getTableDataList("agent", False, "where " & filter)
                            General.myMerge(agent_dataset, t)
                        End If
                    End If
                Catch ex As Exception
                    ' The error is rethrown, so any failure stops the remaining rows from being
                    ' processed.
                    Throw
                End Try


            Next
        Else
            filter = "agent_uuid = '" & _ui.activeselection.agent.agent_uuid & "'"
            agent_dataset = _pdo.getTableDataList("agent", False, "where " & filter)
        End If
    End Sub

    ''' <summary>
    ''' For each loaded agent, its related agent-list rows are merged in when the table does not
    ''' exist yet or holds no row for that uuid. The list is queried on every pass, even when its
    ''' rows turn out to be present.
    ''' </summary>
    Private Sub getExportBelmeMexAgent(ByRef agent_dataset As DataSet)
        For Each dr As DataRow In agent_dataset.Tables("agent").Rows
            Dim uuid As String = dr.Item("agent_uuid").ToString
            Dim temp_dataset As DataSet = _pdo.getBelmeMexAgentList(uuid, False)
            If Not agent_dataset.Tables.Contains("q_belmemex_belmemex_agent") Then
                General.myMerge(agent_dataset, temp_dataset)
            End If
            Dim rows As System.Data.DataRow() = agent_dataset.Tables("q_belmemex_belmemex_agent").Select("agent_uuid = '" & uuid & "'")
            If rows.Length = 0 Then
                General.myMerge(agent_dataset, temp_dataset)
            End If

        Next

        ' The table is renamed only after the loop, because the Select above looks it up by the
        ' query name.
        If agent_dataset.Tables.Contains("q_belmemex_belmemex_agent") Then
            agent_dataset.Tables("q_belmemex_belmemex_agent").TableName = "belmemex_agent"
        End If
    End Sub

    ''' <summary>
    ''' First fetches the message IDs for the asset, then loads the messages for that ID list. If
    ''' nothing is returned, messge_dataset becomes Nothing and no renaming happens. Tables that are
    ''' absent are simply left out.
    ''' </summary>
    Private Sub getAssetExportMessages(ByRef messge_dataset As DataSet, asset_org_site As String, asset_uuid As String)
        Dim listIDs As New DataSet
        listIDs = _pdo.getAssetDataSyncMessageIDList(asset_org_site,, asset_uuid)
        messge_dataset = _pdo.getMessageDatasetByMsgList(listIDs)
        If messge_dataset IsNot Nothing Then
            If messge_dataset.Tables.Contains("q_belmemex_datasync_asset_msg_list") Then
                messge_dataset.Tables("q_belmemex_datasync_asset_msg_list").TableName = "asset_msgs"
            End If
            If messge_dataset.Tables.Contains("q_belmemex_datasync_msg_list") Then
                messge_dataset.Tables("q_belmemex_datasync_msg_list").TableName = "messages"
            End If
            If messge_dataset.Tables.Contains("q_belmemex_datasync_msg_num_data_list") Then
                messge_dataset.Tables("q_belmemex_datasync_msg_num_data_list").TableName = "msg_num_data"
            End If
            If messge_dataset.Tables.Contains("q_belmemex_datasync_msg_chr_data_list") Then
                messge_dataset.Tables("q_belmemex_datasync_msg_chr_data_list").TableName = "msg_chr_data"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Only the first row of "asset" is edited, so the raw asset query must return at least one
    ''' asset row or the indexing below throws.
    ''' </summary>
    Private Sub getExportAsset(ByRef asset_dataset As DataSet, asset_org_site As String, asset_uuid As String)
        asset_dataset = _pdo.getRawAssetDataSet(asset_org_site, asset_uuid)
        ' The segment link table is dropped, so segment membership is not exported.
        If asset_dataset.Tables.Contains("asset_on_segment") Then asset_dataset.Tables.Remove("asset_on_segment")
        asset_dataset.Tables("asset").Rows(0)("lc_aa_local_as") = 1
        asset_dataset.Tables("asset").Rows(0)("lc_ts_local_as") = 1
        ' Only in single-select mode are the three id columns overwritten with the active asset's
        ' type id.
        If _ui.activeselection.isSingleSelectMode Then
            asset_dataset.Tables("asset").Rows(0)("lc_aa_tmp_id") = _ui.activeselection.asset.belmemex_as_type_id
            asset_dataset.Tables("asset").Rows(0)("lc_ts_tmp_id") = _ui.activeselection.asset.belmemex_as_type_id
            asset_dataset.Tables("asset").Rows(0)("lc_test_loc_id") = _ui.activeselection.asset.belmemex_as_type_id
        End If

        ' These columns may be absent, so each is checked before it is written or removed.
        If asset_dataset.Tables("asset").Columns.Contains("lc_model_created") Then
            asset_dataset.Tables("asset").Rows(0)("lc_model_created") = 0
        End If
        If asset_dataset.Tables("asset").Columns.Contains("lc_location") Then
            asset_dataset.Tables("asset").Columns.Remove("lc_location")
        End If

    End Sub

    ''' <summary>
    ''' Probes are loaded with fixed reference filter arguments. The first returned table is
    ''' renamed, so the query must return at least one table.
    ''' </summary>
    Private Sub getExportTestProbe(ByRef probe_dataset As DataSet, asset_org_site As String, asset_uuid As String)
        'These are the reference filters...
        probe_dataset = _pdo.getExportTestEventProbes(asset_org_site, asset_uuid, "000003F0066FD34F", "0", "173")
        probe_dataset.Tables(0).TableName = "ref_BelmeMex_probes"

    End Sub

    ''' <summary>
    ''' site_dataset must already hold a "site" table, or the Select throws. Each agent's site is
    ''' fetched only when its code is not already in that table.
    ''' </summary>
    Private Sub getExportAgentSite(ByRef agent_dataset As DataSet, table_name As String, ByRef site_dataset As DataSet)
        For Each drow As DataRow In agent_dataset.Tables(table_name).Rows

            Dim rows As DataRow() = site_dataset.Tables("site").Select("site_code = '" & drow("org_agent_site") & "'")
            If rows.Length = 0 Then
                Dim sd As DataSet = _pdo.getSitesList(drow("org_agent_site"))
                General.myMerge(site_dataset, sd)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This is the same pattern one level up: the site table must already be filled, and each
    ''' enterprise is fetched once per missing enterprise_id.
    ''' </summary>
    Private Sub getExportSiteEnterprise(ByRef site_dataset As DataSet, ByRef enterprise_dataset As DataSet)
        For Each drow As DataRow In site_dataset.Tables("site").Rows

            Dim rows As DataRow() = enterprise_dataset.Tables("enterprise").Select("enterprise_id = '" & drow("enterprise_id") & "'")
            If rows.Length = 0 Then
                Dim sd As DataSet = _pdo.getEnterpriseList(drow("enterprise_id"))
                General.myMerge(enterprise_dataset, sd)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Every table in the dataset must have all four audit columns, because they are written
    ''' without a check. Only lc_IsPending is optional.
    ''' </summary>
    Private Sub SetUpdateAuditInfo(site_code As String, gmt_Event As String, ByRef incoming_dataset As DataSet)
        For Each dt As DataTable In incoming_dataset.Tables
            For Each dr As DataRow In dt.Rows
                dr("gmt_last_updated") = gmt_Event
                dr("last_upd_db_site") = site_code
                dr("last_upd_db_id") = 1
                dr("rstat_type_code") = 1
                If dt.Columns.Contains("lc_IsPending") Then dr("lc_IsPending") = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fault zones for the active asset are built by the "Diagnostic" component through
    ''' methodInterface. The result is passed with an empty dataset named "FaultZone" to
    ''' CreateFaultExportXML, and that second dataset is what gets written.
    ''' </summary>
    Public Sub ExportFaultZones(save_path As String)
        'Export all faultzones for an asset...
        Dim ui As Object = _ui.getComponentRef("Diagnostic")
        Dim faultzonesDataset As New DataSet
        Dim faultzonesDatasetnoFK As New DataSet
        Dim target_filename As String
        Dim params As New methodInterfaceObjects.FaultZonesByAsset()
        params.showreport = False
        params.AssetUUID = _ui.activeSelection.asset.asset_UUID
        params.AssetOrgSite = _ui.activeSelection.asset.asset_org_site
        params.BelmeMexAssetTypeID = _ui.activeSelection.asset.belmemex_as_type_id
        params.AssetName = _ui.activeSelection.asset.name
        params.AssetLocation = _ui.activeselection.asset.asset_location
        params.as_db_site = _ui.activeSelection.asset.as_db_site
        params.as_db_id = _ui.activeSelection.asset.as_db_id
        params.as_Type_Code = _ui.activeSelection.asset.as_type_code
        params.UserAssetTag = _ui.activeSelection.asset.lc_user_as_tag

        ' The wait cursor is set and DoEvents lets the window repaint before the blocking call.
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()
        Windows.Forms.Application.DoEvents()
        faultzonesDataset = ui.methodInterface("FaultZonesByAsset", params)
        Cursor.Current = Cursors.Default
        faultzonesDatasetnoFK.DataSetName = "FaultZone"
        Try
            ' The schema goes beside the XML file: for example, D:\out\zones.xml gives
            ' D:\out\FaultZone.xsd.
            target_filename = Path.GetDirectoryName(save_path).ToString & Path.DirectorySeparatorChar & "FaultZone.xsd"
            CreateFaultExportXML(faultzonesDatasetnoFK, faultzonesDataset)
            faultzonesDatasetnoFK.WriteXml(save_path)
            ' An existing schema file is kept rather than overwritten.
            If Not File.Exists(target_filename) Then faultzonesDatasetnoFK.WriteXmlSchema(target_filename)
        Catch ex As Exception
            ' On any error the user sees the message, and the sub returns before the completion
            ' notice.
            MessageBox.Show(ex.Message, MultiLang.Translate("Faultzones Export"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        MessageBox.Show(MultiLang.Translate("Faultzone Export Complete."), MultiLang.Translate("Faultzones Export"), MessageBoxButtons.OK, MessageBoxIcon.Information)


    End Sub
    ''' <summary>
    ''' FromWin32 reads the integer as 0x00BBGGRR. So 255 becomes "255,0,0", and 16711680 (0xFF0000)
    ''' becomes "0,0,255".
    ''' </summary>
    Public Sub SetToRGBColor(ByRef incoming_dataset As DataSet)
        Dim dt As DataTable
        Dim dr As DataRow

        For Each dt In incoming_dataset.Tables
            ' The Try is per table. A table without these columns, or with a value that fails to
            ' convert, stops at that row. Rows already converted stay converted, and the next
            ' table is still processed.
            Try
                For Each dr In dt.Rows
                    dr("backColor") = CStr(System.Drawing.ColorTranslator.FromWin32(CInt(dr("backColor"))).R) & "," & CStr(System.Drawing.ColorTranslator.FromWin32(dr("backColor")).G) & "," & CStr(System.Drawing.ColorTranslator.FromWin32(dr("backColor")).B)
                    dr("foreColor") = CStr(System.Drawing.ColorTranslator.FromWin32(CInt(dr("foreColor"))).R) & "," & CStr(System.Drawing.ColorTranslator.FromWin32(dr("foreColor")).G) & "," & CStr(System.Drawing.ColorTranslator.FromWin32(dr("foreColor")).B)
                Next
            Catch ex As Exception

            End Try
        Next


    End Sub


End Class
