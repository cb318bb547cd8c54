' Fetches the global AA template for the current asset type, merges its non-null values into a
' per-asset table that is serialized into one AA row, and records follow-up work for a new asset:
' an install task on the segment's EAC queue with a bus sync signal, and event-history entries
' linking segment and asset. Shared state lives in form fields, so GetGlobalAATemp must fill
' _dsGlobalAA before SetDefaultAAFromGlobal reads it. _segmentUUID, _segmentSite and _segmentName
' feed the queue, history and segment-creation calls, and createNewAssetsSegment overwrites
' _segmentUUID on success. Most methods catch exceptions and report them through DisplayError
' rather than throwing, so callers see failure only through a Boolean or empty-string result where
' one exists.
Imports belmemex.util
Imports System.Drawing
Imports System.Windows.Forms
Imports ZenroLin
Imports System.Reflection
Imports eacDefinitions
Imports SiteAssetType = belmemex.util.General.SiteAssetType

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits BelmemexForm

#Region "Private Methods"


    ''' <summary>
    ''' Loads the global AA template for _belmemexAssetTypeID into _dsGlobalAA; on failure the error
    ''' is shown and _dsGlobalAA keeps whatever it held before, which SetDefaultAAFromGlobal then
    ''' reads.
    ''' </summary>
    Private Sub GetGlobalAATemp()
        Try
            _dsGlobalAA = PdO.getGlobalAATemplate(_belmemexAssetTypeID)
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the AA row for the new asset and leaves it in _assetAARow; its data_value holds the
    ''' byte-serialized Asset_AA_Mlocs dataset built from global rows that have a value.
    ''' asset_template_dataset only goes to the component interface; the row's schema comes from
    ''' _dsAssetTemplate.
    ''' </summary>
    Private Sub SetDefaultAAFromGlobal(ByRef asset_template_dataset As DataSet)
        Cursor.Current = Cursors.WaitCursor
        Dim aa As New DataSet("Asset_AA_Mlocs")
        Dim asset_aa_row As DataRow

        Dim asset_global_aa_rows As DataRow() 'from global Template
        Dim new_row As DataRow
        ' The row is created from the template table's schema but not added to it; callers pick it
        ' up through _assetAARow.
        new_row = _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").NewRow()
        new_row("rstat_type_code") = 1 'set as approved on creation
        new_row("asset_org_site") = _segmentSite

        If UI.activeSelection.appMode = AppMode.Pending Then
            new_row("lc_ispending") = 1
        Else
            new_row("lc_ispending") = 0
        End If

        ' Columns added by name only default to String, so ids and values from the global rows are
        ' stored as text and compared as text by the filters in AddRows.
        aa.Tables.Add("Asset_AA_Mlocs")
        aa.Tables(0).Columns.Add("belmemex_mloc_id")
        aa.Tables(0).Columns.Add("calc_type_id")
        aa.Tables(0).Columns.Add("severity_rank_id")
        aa.Tables(0).Columns.Add("belmemex_as_sect_id")
        aa.Tables(0).Columns.Add("value")
        aa.Tables(0).Columns.Add("rstat_type_code")


        ' When component reference "2" is available, it receives a copy of the global AA data and
        ' its returned dataset replaces _dsGlobalAA; without it the template is used as loaded.
        Dim mceEmaxRef = UI.getComponentRef("2") 'uses this refid
        If (Not mceEmaxRef Is Nothing) Then
            'sets asset aa based on global mloc aa and returns only asset aa tables in the returned dataset
            Dim x As New DataSet
            x = _dsGlobalAA.Copy
            ' Clearing after the copy means _dsGlobalAA ends up holding only what the interface
            ' hands back.
            _dsGlobalAA.Tables.Clear()
            Dim actionInput As New methodInterfaceObjects.mceEmaxInterfaceObject
            actionInput.asset_dataset = asset_template_dataset
            actionInput.global_aa_dataSet = x

            Dim a As Object = mceEmaxRef.methodinterface("setassetaa", actionInput)
            actionInput = CType(a, methodInterfaceObjects.mceEmaxInterfaceObject)
            _dsGlobalAA = actionInput.global_aa_dataSet
        End If

        ' The dataset must still contain q_belmemex_aa_mlocs_by_belmemex_global; each row with a
        ' value passes its base type, section and calc type so AddRows can apply it to every mloc
        ' of that base type.
        asset_global_aa_rows = _dsGlobalAA.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")
        For Each asset_aa_row In asset_global_aa_rows
            AddRows(asset_aa_row("belmemex_mloc_base_type_id"), asset_aa_row("belmemex_as_sect_id"), asset_aa_row("calc_type"), asset_aa_row("value"), _dsGlobalAA, aa)
        Next
        ' The whole AA table travels as one byte array in a single data_value rather than as
        ' separate rows.
        new_row("data_value") = General.DataSetToByteArray(aa)
        _assetAARow = new_row
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' For one global value, adds a row to the first table of new_asset_aa_dataset for each global
    ''' mloc with the same base type, section and calc type, skipping mlocs already present for that
    ''' section and calc type. Example: if base type 7, section 3, calc type 2 matches mlocs 10 and
    ''' 11 and mloc 10 is already in the table, only mloc 11 gets a row with new_val, so the first
    ''' value to reach an mloc wins.
    ''' </summary>
    Private Sub AddRows(
                         ByVal belmemex_mloc_base_type_id As String,
                         ByVal belmemex_as_sect_id As String,
                         ByVal calc_type As String,
                         ByVal new_val As String,
                         ByVal aa_global_dataSet As DataSet,
                         ByRef new_asset_aa_dataset As DataSet)
        Dim new_aa_row As DataRow

        ' get global mloc for each global mloc of the base type selected in Base Drop Down
        Dim global_aa_rows As DataRow() 'gets rows assoc'd with this mloc_id/belmemex_as only
        global_aa_rows = aa_global_dataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")


        For Each my_row As DataRow In global_aa_rows
            ' Duplicate check is per mloc, section and calc type; the same mloc may still appear
            ' once for each other section or calc type.
            Dim list_of_rows As DataRow() = new_asset_aa_dataset.Tables(0).Select("belmemex_mloc_id = '" & my_row("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id ='" & calc_type & "'")
            If list_of_rows.Length <= 0 Then
                new_aa_row = new_asset_aa_dataset.Tables(0).NewRow()
                new_aa_row("belmemex_mloc_id") = my_row("belmemex_mloc_id")
                new_aa_row("calc_type_id") = my_row("calc_type")
                ' severity_rank and rstat_type_code come from the matched global mloc row, while
                ' value comes from the triggering row passed in as new_val.
                new_aa_row("severity_rank_id") = my_row("severity_rank")
                new_aa_row("belmemex_as_sect_id") = belmemex_as_sect_id
                new_aa_row("value") = new_val
                new_aa_row("rstat_type_code") = my_row("rstat_type_code")
                new_asset_aa_dataset.Tables(0).Rows.Add(new_aa_row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Queues an install task only when the segment in _segmentUUID returns at least one EAM row;
    ''' the first row supplies both eam_uuid and eac_UUID.
    ''' </summary>
    Private Sub addToEACTaskQueue(asset_org_site As String, asset_uuid As String)
        Dim ds_result_add_eac As New DataSet
        Dim successfully_added_error_msg As String = ""
        ' Any failure here is reported through DisplayError (written to the error log), so a task
        ' that was not queued is on record.
        Try
            ds_result_add_eac = PdO.getEACEAMOnSegmentList("", _segmentUUID)
            If ds_result_add_eac.Tables(0).Rows.Count > 0 Then 'eam exists -add install eac to task queue
                Dim eam_uuid As String = ds_result_add_eac.Tables(0).Rows(0)("eam_uuid").ToString()
                Dim ds As New DataSet
                Dim dsQueueResults As New DataSet
                Dim eac_uuid As String = ds_result_add_eac.Tables(0).Rows(0)("eac_UUID").ToString().Trim()
                ' The install payload is a JSON string built by concatenation, carrying the EAM,
                ' the segment site and UUID, and the new asset's UUID.
                Dim data_value = "{  ""processInstallAsset"": {""dataArea"": {""process"": { },""InstallAsset"": { ""eam_uuid"": """ & eam_uuid & """, ""segment_site"": """ & _segmentSite & """, ""segement_uuid"": """ & _segmentUUID & """, ""asset_uuid"": """ & asset_uuid & """ } } } }"
                ' Only the table schema is wanted: its rows are cleared and AcceptChanges run so
                ' the single row added below is the only change the create call submits.
                ds = PdO.getEACTaskQueue(, , , , , , , , , True, )
                ds.Tables(0).Rows.Clear()
                ds.AcceptChanges()

                Dim dr As DataRow = ds.Tables(0).NewRow
                dr("eac_uuid") = eac_uuid
                ' Request and last-updated times are both taken from the current UTC time and
                ' formatted by the shared General helper.
                dr("gmt_request_time") = General.convertTestDateTimeStandardFormat(DateTime.Now.ToUniversalTime().ToString(), 0)
                dr("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                dr("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                dr("priority") = "1"     '// medium  priority queue
                dr("completed") = "0"    '// complete flag = false
                dr("gmt_last_updated") = General.convertTestDateTimeStandardFormat(DateTime.Now.ToUniversalTime().ToString(), 0)
                dr("last_upd_db_site") = _segmentSite
                dr("last_upd_db_id") = "1"
                dr("rstat_type_code") = "1" '// approved
                dr("lc_isPending") = "1"
                dr("eam_action_type") = "1" '// install 
                dr("data_value") = data_value

                ds.Tables(0).Rows.Add(dr)
                ' The sync signal goes out only when the create call returns at least one result
                ' row; the first cell of that row is kept in successfully_added_error_msg.
                PdO.createEACTaskQueue(ds, dsQueueResults)
                If (dsQueueResults.Tables(0).Rows.Count > 0) Then
                    successfully_added_error_msg = dsQueueResults.Tables(0).Rows(0).Item(0).ToString()
                    ' Send signal message to trigger sync
                    sendBusSyncTaskMessage(eac_uuid)
                End If

            End If
        Catch ex As Exception
            'couldn't add to EAC Queue
            DisplayError(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Sends a syncTaskOnly message naming the agent and the EAC over the bus; any failure is
    ''' swallowed, so queuing an install never fails because of this signal.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(eac_uuid As String)
        Try
            Dim bodinterfaceObj As bodInterface = New bodInterface("syncTaskOnly", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""", False)
            References.AzureBus.SendMessage(bodinterfaceObj.getJsonString)
        Catch ex As Exception
            'couldn't send syncTaskOnlyMessage
        End Try
    End Sub


    ''' <summary>
    ''' Only when the active selection is a segment, writes two history events from one row: first
    ''' on the segment (entity_type 1) with asset info, then the same row is changed to carry
    ''' segment info on the new asset (entity_type 0) and submitted again.
    ''' </summary>
    Private Sub addToAssetSegmentHistory(new_asset_UUID As String)
        Try
            'Segment
            If UI.activeSelection.segment.isSegment Then
                Dim dsEvents As New DataSet
                Dim eventRow As DataRow
                Dim eventInfo As DataSet
                Dim gmt As String
                Dim gmtNow As Date = Now.ToUniversalTime()

                gmt = General.convertTestDateTimeStandardFormat(gmtNow)
                dsEvents = PdO.getEventHistoryTemplate()
                eventRow = dsEvents.Tables(0).NewRow
                ' user_tag_ident is read from the first row of the asset table in
                ' _dsAssetTemplate, so that row must exist before this runs.
                eventInfo = _assetInterface.GenerateEventInfoAssetDataValue(new_asset_UUID, _dsAssetTemplate.Tables("asset").Rows(0)("user_tag_ident"))
                eventRow("data_value") = eventInfo.GetXml
                eventRow("event_type_uuid") = "ECC99353-412B-4995-BD71-1CBC6FC16C7C"
                eventRow("event_date") = gmt
                eventRow("agent_uuid") = UI.activeSelection.agent.agent_uuid
                eventRow("entity_uuid") = UI.activeSelection.segment.segment_uuid
                eventRow("entity_type") = 1
                eventRow("gmt_last_updated") = gmt
                eventRow("last_upd_db_site") = UI.activeSelection.segment.segment_site
                eventRow("last_upd_db_id") = "0"
                eventRow("rstat_type_code") = "1"
                eventRow("lc_IsPending") = "0"
                dsEvents.Tables(0).Rows.Add(eventRow)
                If PdO.createEventHistory(dsEvents) Then
                    Debug.WriteLine("couldn't add event seg history")
                End If
                eventInfo = _assetInterface.GenerateEventInfoSegmentDataValue(_segmentUUID, _segmentName)
                ' data_value is set through Rows(0) while the entity fields go through eventRow,
                ' so both must refer to the one row added above for the second event to be
                ' consistent.
                dsEvents.Tables(0).Rows(0)("data_value") = eventInfo.GetXml
                'entity_uuid = new_asset_UUID, entity_type = 0 for asset
                eventRow("entity_uuid") = new_asset_UUID
                eventRow("entity_type") = 0
                If PdO.createEventHistory(dsEvents) Then
                    Debug.WriteLine("couldn't add event asset history")
                End If

            End If
        Catch ex As Exception
            ' Any failure, including one between the two submissions, is reported once and the
            ' rest of the history is not written.
            DisplayError(ex, "error adding to seg history")
        End Try

    End Sub


    ''' <summary>
    ''' When the drive-on checkbox exists and is unchecked, blanks text boxes and resets combo boxes
    ''' in _cbEnabledOnCheckList to index 0, and empties the template's drive_on_asset table; when
    ''' checked, nothing is changed.
    ''' </summary>
    Private Sub setDriveOnAssetFields()
        If Not _driverCB Is Nothing Then
            For Each c As Object In _cbEnabledOnCheckList
                Try
                    If _driverCB.Checked = False Then
                        If TypeOf c Is TextBox Then
                            c.text = ""
                        ElseIf TypeOf c Is ComboBox Then
                            ' A combo box with no items throws here; the per-control Try lets the
                            ' loop carry on with the remaining controls.
                            c.selectedindex = 0
                        End If
                    End If


                Catch ex As Exception

                End Try


            Next
            For Each c As Object In _cbEnabledOnUnCheckList
                Try


                Catch ex As Exception

                End Try

            Next
            Try

                If _driverCB.Checked = False Then
                    If Not _dsAssetTemplate Is Nothing Then
                        If _dsAssetTemplate.Tables.Contains("drive_on_asset") Then
                            _dsAssetTemplate.Tables("drive_on_asset").Rows.Clear()
                        End If

                    End If

                End If
            Catch ex As Exception

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Creates a segment named _segmentName, with one child link and one on-site row both keyed by
    ''' _newAssetSegmentUUID and _segmentSite, and on success stores the server-assigned key in
    ''' _segmentUUID. Returns False if createSegment fails or anything throws, leaving _segmentUUID
    ''' as it was.
    ''' </summary>
    Private Function createNewAssetsSegment() As Boolean
        Dim newSegmentData As DataSet
        Dim result_ds As New DataSet
        Dim sg_row As DataRow
        Try
            newSegmentData = PdO.getSegmentTemplate()
            sg_row = newSegmentData.Tables("q_belmemex_sg_tmp").NewRow
            sg_row("sg_db_site") = BELMEMEX_SITE_CODE 'must be belmemex_site_code from registration reg
            sg_row("sg_db_id") = 0 'if 0, local server will assign id accordingly
            sg_row("sg_type_code") = 1
            sg_row("segment_group_yn") = "N"
            sg_row("user_tag_ident") = _segmentName
            sg_row("name") = _segmentName
            sg_row("rstat_type_code") = 1 'approved on creation
            sg_row("severity_rank") = -1 'not discrete
            sg_row("is_virtual") = "0" 'not virtual
            If UI.activeSelection.appMode = AppMode.Pending Then
                sg_row("lc_IsPending") = 1
            Else
                sg_row("lc_IsPending") = 0
            End If
            newSegmentData.Tables("q_belmemex_sg_tmp").Rows.Add(sg_row)
            ' The child and on-site tables are cleared first so only the rows built here are
            ' submitted with the new segment.
            newSegmentData.Tables("segment_children").Rows.Clear()
            sg_row = newSegmentData.Tables("segment_children").NewRow
            sg_row("segment_site") = _segmentSite
            sg_row("segment_uuid") = _newAssetSegmentUUID
            sg_row("child_sg_site") = _segmentSite
            sg_row("ordering_seq") = 1
            sg_row("lc_top_sg") = 0
            sg_row("rstat_type_code") = 1 'approved on creation
            sg_row("lc_ispending") = 0
            newSegmentData.Tables("segment_children").Rows.Add(sg_row)

            newSegmentData.Tables("q_belmemex_sg_on_site_tmp").Rows.Clear()
            sg_row = newSegmentData.Tables("q_belmemex_sg_on_site_tmp").NewRow
            sg_row("site_code") = _segmentSite
            sg_row("segment_uuid") = _newAssetSegmentUUID
            sg_row("rstat_type_code") = 1 'approved on creation
            sg_row("lc_ispending") = 0
            newSegmentData.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(sg_row)

            result_ds = New DataSet
            ' The create call targets the active selection's site, while the rows themselves carry
            ' BELMEMEX_SITE_CODE and _segmentSite.
            If Not PdO.createSegment(newSegmentData, result_ds, UI.activeSelection.site.site_code) Then
                Return False
            End If
            'new_asset_segment_uuid should now be assigned a value since segment template is a table with result
            'from create method includes in key field "uuid_list" and its value will be the new uuid in the dbset
            _segmentUUID = result_ds.Tables("keys").Rows(0)("value")
            Return True
        Catch ex As Exception
            DisplayError(ex)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' A segment_uuid of "0" stands for the site itself, so the name is the user_tag_ident of the
    ''' site row whose site_code matches; otherwise it is the first segment row's user_tag_ident. No
    ''' matching site or any error gives an empty string.
    ''' </summary>
    Private Function GetSegmentName(segment_site As String, segment_uuid As String) As String
        Dim segmentResults As DataSet
        Dim r As DataRow
        Dim segment_name As String = ""
        Try

            If segment_uuid = "0" Then
                segmentResults = PdO.getSitesList(segment_site)
                For Each r In segmentResults.Tables("site").Rows
                    If r("site_code") = segment_site Then
                        segment_name = r("user_tag_ident")
                        Exit For
                    End If
                Next
            Else
                segmentResults = PdO.getSegment(segment_uuid)
                segment_name = segmentResults.Tables("segment").Rows(0)("user_tag_ident")
            End If

        Catch ex As Exception
            segment_name = ""
        End Try

        Return segment_name
    End Function

#End Region

End Class
End Namespace
