' Builds a new asset from an asset model and installs it on a folder (segment). The model's asset
' template DataSet is fetched, and any empty tables get default rows. Every row is then stamped
' with the segment's site and a pending flag, and the data layer saves it and returns the new
' asset's key. After the save, history events link the asset and the segment. When an EAM sits on
' the segment, an install task is queued for its EAC and a sync message is sent on the bus. Data
' access, the active selection and the app mode all come through the shared ReferenceObjects in
' _refs, and errors are shown through Debug.DisplayError rather than thrown.
Imports AssetManager.UI.Common
Imports AssetManager.UserInterface
Imports belmemex.util
Imports belmemex.util.selection
Imports eacDefinitions
Imports AssetManager.InterfaceLayer
Namespace belmemex.assetmanager.models
Public Class AssetFromModelCreator

    ''' <summary>
    ''' Gateway to the data layer (Pdo), the UI's active selection and app mode, and the message
    ''' bus; every method reads through it, so the constructor must set it before any other call.
    ''' </summary>
    Private _refs As ReferenceObjects
    Sub New(ByRef refObjects As ReferenceObjects)
        _refs = refObjects
    End Sub

    ''' <summary>
    ''' Queues an install-asset task for the EAC that controls the segment's EAM, then asks for a
    ''' sync over the bus; it does nothing when the segment has no EAM.
    ''' </summary>
    Private Sub addToEACTaskQueue(segment_site As String, segment_uuid As String, asset_org_site As String, asset_uuid As String)
        Dim eamTasks As New DataSet
        Try


            '   Get EAM UUID
            eamTasks = _refs.Pdo.getEACEAMOnSegmentList("", segment_uuid)
            ' With several EAM rows, only the first row's EAM and EAC keys are used.
            If eamTasks.Tables(0).Rows.Count > 0 Then

                Dim response_msgs As String = ""
                Dim dummyDs As New DataSet
                Dim responseDs As New DataSet
                Dim eam_uuid As String = eamTasks.Tables(0).Rows(0).Item("eam_uuid").ToString
                Dim eac_uuid As String = eamTasks.Tables(0).Rows(0).Item("eac_UUID").ToString().Trim
                Dim dtime As DateTime = DateTime.Now.ToUniversalTime()
                ' One UTC timestamp serves as both the request time and the last-updated time of
                ' the task row.
                Dim gmt_request_time As String = Global.belmemex.util.General.convertTestDateTimeStandardFormat(dtime.ToString(), 0)

                ' The task's payload is a JSON install request built by string concatenation from
                ' the segment, EAM and asset keys and sites.
                Dim new_val As String = "{  ""processInstallAsset"": {""dataArea"": {""process"": { },""InstallAsset"": { ""segment_site"": """ & segment_site &
                    """, ""segment_uuid"": """ & segment_uuid & """, ""eam_uuid"": """ & eam_uuid & """,  ""asset_org_site"": """ & asset_org_site & """, ""asset_uuid"": """ & asset_uuid & """ } } } }"

                ' The task-queue query is used only for its table schema: Rows.Clear removes its
                ' rows and AcceptChanges resets the table, so the dataset handed to
                ' createEACTaskQueue holds just the new row.
                responseDs = _refs.Pdo.getEACTaskQueue(, , , , , , , , , True, )
                responseDs.Tables(0).Rows.Clear()
                responseDs.AcceptChanges()

                Dim newRow As DataRow = responseDs.Tables(0).NewRow()
                newRow.Item("eac_uuid") = eac_uuid
                newRow.Item("gmt_request_time") = gmt_request_time
                newRow.Item("org_agent_site") = _refs.UI.activeSelection.Agent.agent_org_site
                newRow.Item("agent_uuid") = _refs.UI.activeSelection.Agent.agent_uuid
                newRow.Item("priority") = "1"
                newRow.Item("completed") = "0"
                newRow.Item("gmt_last_updated") = gmt_request_time
                newRow.Item("last_upd_db_site") = segment_site
                newRow.Item("last_upd_db_id") = "1"
                newRow.Item("rstat_type_code") = "1"
                newRow.Item("lc_isPending") = "1"
                newRow.Item("eam_action_type") = "1"

                newRow.Item("data_value") = new_val

                responseDs.Tables(0).Rows.Add(newRow)

                ' createEACTaskQueue reports through dummyDs; only when that holds at least one
                ' row is its first cell kept and the bus sync message sent.
                _refs.Pdo.createEACTaskQueue(responseDs, dummyDs)

                If dummyDs.Tables(0).Rows.Count > 0 Then
                    response_msgs = dummyDs.Tables(0).Rows(0).Item(0).ToString
                    Me.sendBusSyncTaskMessage(eac_uuid)
                End If
            End If


        Catch ex As Exception
            ' Errors are shown, not rethrown, so the caller still goes on and reports the asset
            ' creation as successful.
            Debug.DisplayError(ex, "error adding to EAC task queue")
        End Try



    End Sub
    ''' <summary>
    ''' Sends a syncTaskOnly message on the Azure bus as the JSON of a bodInterface; it carries the
    ''' active agent's key, the EAC key and a sync-status note, not the task data.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(eac_uuid As String)
        Try
            Dim iface As New bodInterface("syncTaskOnly", "9.0", "1.0", _refs.UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""", False)
            _refs.AzureBus.SendMessage(iface.getJsonString())
        Catch ex As Exception
            Debug.DisplayError(ex, "error sending bus sync task message")
        End Try

    End Sub
    ''' <summary>
    ''' Writes two history events, only when the active selection is a segment: one against the
    ''' segment (entity_type 1) whose data describes the new asset, then one against the asset
    ''' (entity_type 0) whose data describes the segment.
    ''' </summary>
    Private Sub addToAssetSegmentHistory(new_asset_UUID As String, asset_user_tag_ident As String)
        Try

            If _refs.UI.activeSelection.segment.isSegment Then

                '1004109: Part code: add event history related to the segment
                Dim eventHistory As New DataSet
                Dim eventInfo As DataSet
                Dim drEventHistory As DataRow
                Dim gmt_last_updated As String
                Dim dtime As DateTime = Now.ToUniversalTime()
                gmt_last_updated = Global.belmemex.util.General.convertTestDateTimeStandardFormat(dtime, 0)


                eventHistory = _refs.Pdo.getEventHistoryTemplate
                drEventHistory = eventHistory.Tables(0).NewRow
                eventInfo = AssetInterface.GetInstance().GenerateEventInfoAssetDataValue(new_asset_UUID, asset_user_tag_ident)
                drEventHistory.Item("data_value") = eventInfo.GetXml()
                drEventHistory.Item("event_type_uuid") = "ECC99353-412B-4995-BD71-1CBC6FC16C7C" 'event type = SEGMENT FRAGMENT DATA MODIFICATION
                drEventHistory.Item("event_date") = gmt_last_updated
                drEventHistory.Item("agent_uuid") = _refs.UI.activeSelection.agent.agent_uuid
                drEventHistory.Item("entity_uuid") = _refs.UI.activeSelection.segment.segment_uuid
                drEventHistory.Item("entity_type") = 1
                drEventHistory.Item("gmt_last_updated") = gmt_last_updated
                drEventHistory.Item("last_upd_db_site") = _refs.UI.activeSelection.segment.segment_site
                drEventHistory.Item("last_upd_db_id") = "0"
                drEventHistory.Item("rstat_type_code") = "1"
                drEventHistory.Item("lc_IsPending") = "0"

                eventHistory.Tables(0).Rows.Add(drEventHistory)
                If (_refs.Pdo.createEventHistory(eventHistory)) Then
                    Debug.WriteLine("couldn't add event seg history")
                End If

                ' now do it for the EVENT_TYPE_ASSET_DATA_INSERT
                eventInfo = AssetInterface.GetInstance().GenerateEventInfoSegmentDataValue(_refs.UI.activeSelection.segment.segment_uuid, _refs.UI.activeSelection.segment.name)
                ' The second event reuses the same row, since row 0 and drEventHistory are one
                ' DataRow; only the data, entity and entity type change, while the event type,
                ' date, agent and site stay as in the first event.
                eventHistory.Tables(0).Rows.Item(0).Item("data_value") = eventInfo.GetXml()
                drEventHistory.Item("entity_uuid") = new_asset_UUID
                drEventHistory.Item("entity_type") = 0

                If (_refs.Pdo.createEventHistory(eventHistory)) Then
                    Debug.WriteLine("couldn't add event asset history")
                End If

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "error adding to seg history")
        End Try

    End Sub
    ''' <summary>
    ''' Creates a segment named segment_name on segment_site with new_asset_segment_uuid as its
    ''' single child. The new key comes back through the ByRef segment_uuid, whose incoming value is
    ''' not read. Returns False when createSegment reports failure or anything throws.
    ''' </summary>
    Private Function createNewAssetsSegment(segment_site As String, ByRef segment_uuid As String, segment_name As String, model_db_site As String, new_asset_segment_uuid As String) As Boolean
        Dim fragmentData As DataSet
        Dim responseDs As New DataSet
        Dim dRow As DataRow

        Try

            fragmentData = _refs.Pdo.getSegmentTemplate()

            dRow = fragmentData.Tables("q_belmemex_sg_tmp").NewRow()
            dRow.Item("sg_db_site") = "000003F0066FD34F"
            dRow.Item("sg_db_id") = 0
            dRow.Item("sg_type_code") = 1
            dRow.Item("segment_group_yn") = "N"
            dRow.Item("user_tag_ident") = segment_name  '    segmentName
            dRow.Item("name") = segment_name  '    segmentName
            dRow.Item("rstat_type_code") = 1
            dRow.Item("severity_rank") = -1
            dRow.Item("is_virtual") = "0"
            ' Planning-edit mode saves the row as pending (1) and any other mode saves it live
            ' (0); the same rule recurs below.
            If (_refs.UI.getAppMode = AppMode.Plnedit) Then
                dRow.Item("lc_IsPending") = 1
            Else
                dRow.Item("lc_IsPending") = 0
            End If
            fragmentData.Tables("q_belmemex_sg_tmp").Rows.Add(dRow)


            ' The child and site tables are emptied first so the save carries exactly one child
            ' link and one site row.
            fragmentData.Tables("segment_children").Rows.Clear()
            dRow = fragmentData.Tables("segment_children").NewRow()
            dRow.Item("segment_uuid") = new_asset_segment_uuid
            dRow.Item("ordering_seq") = 1
            dRow.Item("lc_top_sg") = 0
            dRow.Item("rstat_type_code") = 1
            dRow.Item("lc_ispending") = 0

            fragmentData.Tables("segment_children").Rows.Add(dRow)

            fragmentData.Tables("q_belmemex_sg_on_site_tmp").Rows.Clear()
            dRow = fragmentData.Tables("q_belmemex_sg_on_site_tmp").NewRow()
            dRow.Item("site_code") = segment_site
            dRow.Item("lc_IsPending") = 0
            fragmentData.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(dRow)

            responseDs = New DataSet
            '    Save the Segment description.
            If Not _refs.Pdo.createSegment(fragmentData, responseDs, _refs.ActiveSelection.site.site_code) Then
                Return False
            End If
            ' createSegment returns the new segment's key in the first row of its keys table.
            segment_uuid = responseDs.Tables("keys").Rows(0).Item("value")
            createNewAssetsSegment = True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Points the template at the target segment. It replaces the asset_on_segment rows with a
    ''' single installation row and stamps segment_site as asset_org_site on the asset,
    ''' characteristic, numeric, test, probe and warning-limit rows, so the asset belongs to the
    ''' segment's site.
    ''' </summary>
    Private Sub FillOutAssetOnSegment(asset_template_ds As DataSet, segment_site As String, segment_uuid As String)
        Dim timeStamp As String = Global.belmemex.util.General.convertTestDateTime(Now.ToUniversalTime(), 0)
        Dim aosList As DataSet = _refs.Pdo.getAssetsOnSegmentList(segment_site, segment_uuid)

        Dim num_aos As Integer = aosList.Tables(0).Rows.Count
        Dim new_ordering_seq As Integer
        ' The new asset goes after the last listed one: if the last of three listed rows has
        ' ordering_seq 3, it gets 4; an empty segment gives 1.
        If num_aos < 1 Then
            new_ordering_seq = 1
        Else
            new_ordering_seq = aosList.Tables(0).Rows(num_aos - 1).Item("ordering_seq") + 1
        End If

        ' asset_on_segment
        asset_template_ds.Tables("asset_on_segment").Rows.Clear()
        Dim dRow As DataRow = asset_template_ds.Tables("asset_on_segment").NewRow()
        dRow.Item("asset_org_site") = segment_site
        dRow.Item("segment_site") = segment_site
        dRow.Item("segment_uuid") = segment_uuid
        ' The installing agent is the active selection's agent, and the install time is the UTC
        ' timestamp taken above.
        dRow.Item("installed_by_agent_site") = _refs.ActiveSelection.agent.agent_org_site
        dRow.Item("installed_by_agent_uuid") = _refs.ActiveSelection.agent.agent_uuid
        dRow.Item("gmt_installed") = timeStamp
        dRow.Item("lc_ordering_seq") = new_ordering_seq
        dRow.Item("lc_status") = 1
        dRow.Item("lc_install_status_id") = 1
        dRow.Item("rstat_type_code") = 1
        If (_refs.UI.getAppMode = AppMode.Plnedit) Then
            dRow.Item("lc_ispending") = 1
        Else
            dRow.Item("lc_ispending") = 0
        End If
        asset_template_ds.Tables("asset_on_segment").Rows.Add(dRow)

        ' The template must contain at least one "asset" row and one "q_belmemex_aa_asset_tmp" row.
        ' Only the first row of each is updated.
        dRow = asset_template_ds.Tables("asset").Rows(0)

        dRow.Item("asset_org_site") = segment_site

        ' asset_chr_tmp
        For Each chrDr As DataRow In asset_template_ds.Tables("asset_chr_tmp").Rows
            chrDr.Item("asset_org_site") = segment_site
            If (_refs.UI.getAppMode = AppMode.Plnedit) Then
                chrDr.Item("lc_IsPending") = 1
            Else
                chrDr.Item("lc_IsPending") = 0
            End If
        Next

        For Each anDr As DataRow In asset_template_ds.Tables("asset_num_tmp").Rows
            anDr.Item("asset_org_site") = segment_site
            If (_refs.UI.getAppMode = AppMode.Plnedit) Then
                anDr.Item("lc_IsPending") = 1
            Else
                anDr.Item("lc_IsPending") = 0
            End If
        Next

        ' q_belmemex_ts_num_data_by_asset
        For Each npbDr As DataRow In asset_template_ds.Tables("q_belmemex_ts_num_data_by_asset").Rows
            npbDr.Item("asset_org_site") = segment_site
        Next


        ' q_belmemex_ts_test_locations_by_asset_id
        For Each tlbaiDr As DataRow In asset_template_ds.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows
            tlbaiDr.Item("asset_org_site") = segment_site
        Next

        ' q_belmemex_ts_probe
        For Each tpDr As DataRow In asset_template_ds.Tables("q_belmemex_ts_probe").Rows
            tpDr.Item("asset_org_site") = segment_site
        Next

        ' q_belmemex_aa_asset_tmp
        Dim aDr As DataRow = asset_template_ds.Tables("q_belmemex_aa_asset_tmp").Rows(0)
        aDr.Item("asset_org_site") = segment_site
        If (_refs.UI.getAppMode = AppMode.Plnedit) Then
            aDr.Item("lc_IsPending") = 1
        Else
            aDr.Item("lc_IsPending") = 0
        End If
    End Sub

    ''' <summary>
    ''' The template of the model's type comes without rows: the asset row gets what the Add Asset window writes (the
    ''' type, its global warning and test set-up references, health level 0, pending in life-cycle mode), and the
    ''' asset's warning limits row and its probe rows are added.
    ''' </summary>
    Private Sub AddAssetRows(template As DataSet, params As AssetFromModelCreatorParams)
        ' Here pending follows the LifeCycle mode of the active selection, while
        ' FillOutAssetOnSegment tests for Plnedit; each check sets the flag only on the rows it
        ' writes.
        Dim pending As Integer = If(_refs.UI.activeSelection.appMode = AppMode.LifeCycle, 1, 0)
        ' Each table is filled only when the template left it empty, so rows the model already
        ' supplies are kept as they are.
        If template.Tables("asset").Rows.Count = 0 Then
            ' The type lookup takes its first row, and an empty result throws into the caller's
            ' handler, which returns False. The one type id serves as warning template, test
            ' set-up template and test location id.
            Dim belmemex_as_type_id = _refs.Pdo.getBelmeMexAssetTypesInfo(params.as_db_site, params.as_db_id, params.as_type_code, False).Tables(0).Rows(0)("belmemex_as_type_id")
            Dim asset_row As DataRow = template.Tables("asset").NewRow
            asset_row("as_type_code") = params.as_type_code
            asset_row("as_db_site") = params.as_db_site
            asset_row("as_db_id") = params.as_db_id
            asset_row("lc_aa_tmp_id") = belmemex_as_type_id
            asset_row("lc_aa_local_as") = 1
            asset_row("lc_health_level_id") = 0
            asset_row("lc_ts_tmp_id") = belmemex_as_type_id
            asset_row("lc_ts_local_as") = 1
            asset_row("lc_test_loc_id") = belmemex_as_type_id
            asset_row("lc_ispending") = pending
            template.Tables("asset").Rows.Add(asset_row)
        End If
        If template.Tables("q_belmemex_aa_asset_tmp").Rows.Count = 0 Then
            Dim aa_row As DataRow = template.Tables("q_belmemex_aa_asset_tmp").NewRow
            aa_row("rstat_type_code") = 1
            template.Tables("q_belmemex_aa_asset_tmp").Rows.Add(aa_row)
        End If
        ' The probes of the type's EMAX tests, none chosen yet, as the Add Asset window gives them (its test set-up reads one).
        If template.Tables("q_belmemex_ts_probe").Rows.Count = 0 Then
            ' Each tech-summary row with class '2' yields one probe row carrying its test type and
            ' section; with no such rows the probe table stays empty.
            For Each test As DataRow In _refs.Pdo.getBelmeMexTechSummaryByAssetTypeList(params.as_db_site, params.as_db_id, params.as_type_code).Tables("q_belmemex_tech_summary_by_asset_type").Select("belmemex_tech_class_id = '2'")
                Dim probe_row As DataRow = template.Tables("q_belmemex_ts_probe").NewRow
                probe_row("probe_id") = 0
                probe_row("test_type_id") = test("test_type_id")
                probe_row("belmemex_as_sect_id") = test("belmemex_as_sect_id")
                probe_row("belmemex_tech_class_id") = test("belmemex_tech_class_id")
                probe_row("rstat_type_code") = 1
                probe_row("lc_IsPending") = pending
                template.Tables("q_belmemex_ts_probe").Rows.Add(probe_row)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates the asset from the model: the model's asset template (nameplate, test setup, warning
    ''' settings) named as the user typed, installed on the folder, written by the data layer's
    ''' createAssetByModel; then its history entry and, on a PdMAEYE folder, the controller's install
    ''' task. The site navigator shows the new asset. False when the model gives no template or the save fails.
    ''' </summary>
    Public Function CreateNewAssetFromModel(ByVal params As AssetFromModelCreatorParams, ByVal segment_site As String, ByVal segment_uuid As String, ByVal segment_name As String) As Boolean
        Try
            Dim template As DataSet = _refs.Pdo.getAssetTemplateByModel(params.model_id)
            ' No template, or one without an asset table, ends at once with False before anything
            ' is saved.
            If template Is Nothing OrElse Not template.Tables.Contains("asset") Then Return False
            ' Order matters: AddAssetRows must run first, because the name is written to asset row
            ' 0 and FillOutAssetOnSegment reads row 0 of the asset and warning-limit tables.
            AddAssetRows(template, params)
            template.Tables("asset").Rows(0)("user_tag_ident") = params.asset_name
            FillOutAssetOnSegment(template, segment_site, segment_uuid)
            Dim keys As New DataSet
            ' The result of createAssetByModel is not checked; the new key is read from the first
            ' row of the keys table it fills, and a missing table or row throws into the handler
            ' below.
            _refs.Pdo.createAssetByModel(template, "", params.model_db_site, params.model_db_id, params.model_id, segment_site, keys)
            Dim new_asset_uuid As String = keys.Tables("keys").Rows(0)("value").ToString
            addToAssetSegmentHistory(new_asset_uuid, params.asset_name)
            ' The task is queued only when the segment has an EAM; addToEACTaskQueue then looks up
            ' the EAM again and uses the first one.
            If _refs.Pdo.getEAMOnSegment(segment_uuid).Tables(0).Rows.Count > 0 Then addToEACTaskQueue(segment_site, segment_uuid, segment_site, new_asset_uuid)
            ' The navigator reloads the folder and shows the new asset only when its form is open.
            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolderAndDisplayAsset(segment_site, new_asset_uuid, segment_site, segment_uuid)
            End If
            Return True
        Catch ex As Exception
            ' Any exception from these steps, including ones after the save, is shown and gives
            ' False; errors inside the history and queue helpers are caught there and never reach
            ' this handler.
            Debug.DisplayError(ex, "CreateNewAssetFromModel")
            Return False
        End Try
    End Function

End Class
End Namespace
