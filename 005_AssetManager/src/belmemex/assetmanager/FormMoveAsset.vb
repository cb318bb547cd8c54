' Moves the active asset from its current segment to a destination the user picks, either as a
' segment or by pointing at another asset. init captures the asset, its source segment and its
' install details; UpdateLocationFromSegment or UpdateLocationFromAsset then fill the destination
' fields, the path label and tooltip, and a 1-based ordering position from GetRelativeOrderingSeq,
' and set _destinationSet. Other private methods write event history on both segments, queue EAC
' install or remove tasks with an optional bus sync message, check that a segment still exists,
' and offer to unlink MTAP. The fields are state shared between these calls, so init must run
' before either update method.
Imports System.ComponentModel
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormMoveAsset : Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Identity of the asset being moved, copied from ActiveAsset in init and not changed
    ''' afterwards.
    ''' </summary>
    Private _assetUUID As String
    Private _assetBelmeMexAsTypeID As String
    ''' <summary>
    ''' Source location, fixed in init; the type code is read from the segment record rather than
    ''' from the selection.
    ''' </summary>
    Private _fromSegmentUUID As String
    Private _fromSiteCode As String
    Private _fromSegmentType As Integer
    ''' <summary>
    ''' The asset's org site. It is used to match the asset in ordering counts and in the MTAP
    ''' lookup, and it is written as last_upd_db_site on queued tasks.
    ''' </summary>
    Private _originalSite As String
    ''' <summary>
    ''' Destination location, set by either update method. UpdateLocationFromSegment puts the
    ''' previous values back if it fails.
    ''' </summary>
    Private _toSegmentUUID As String
    Private _toSiteCode As String
    Private _toSegmentType As Integer
    Private _toolTipTo As ToolTip
    ''' <summary>
    ''' Declared as String but assigned Integer results. An empty string means no position has been
    ''' computed for the current destination.
    ''' </summary>
    Private _orderingSeq As String
    ''' <summary>
    ''' Read from the asset's current segment row in init. They stay empty when the column is
    ''' DBNull.
    ''' </summary>
    Private _installedByAgentSite As String = ""
    Private _installedByAgentUUID As String = ""
    ''' <summary>
    ''' The site that _dsAssetOnSegmentList was last loaded for, so the list is reloaded only when
    ''' the destination site changes.
    ''' </summary>
    Private _lastSiteID As String
    Private _lcSessionID As String
    Private _gmtInstalled As String
    ''' <summary>
    ''' While True, both update methods return at once without touching the destination; init resets
    ''' it.
    ''' </summary>
    Private _updatingTree As Boolean = False
    ''' <summary>
    ''' True once a destination has been accepted. A deleted destination folder clears it.
    ''' </summary>
    Private _destinationSet As Boolean = False
    ''' <summary>
    ''' Cached asset-on-segment list. init, both update methods and GetRelativeOrderingSeq all
    ''' overwrite it.
    ''' </summary>
    Private _dsAssetOnSegmentList As DataSet

    ''' <summary>
    ''' Passes the references and True to the base form. The OK handler is attached with AddHandler
    ''' rather than a Handles clause.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    ''' <summary>
    ''' Builds a one-row parameter set with the org site and uuid, then asks for the assignment
    ''' summary. It returns True only when the first row's local_aa is "1".
    ''' </summary>
    Private Function doesAssetHaveAlertAlarmsSetToLocal(asset_org_site As String, asset_uuid As String) As Boolean
        Dim ds As New DataSet
        Dim param_ds As New DataSet("Asset")
        Dim params As DataRow

        Dim retVal As Boolean = False
        Try
            param_ds.Tables.Add(New DataTable("Asset_info"))
            param_ds.Tables(0).Columns.Add("asset_org_site")
            param_ds.Tables(0).Columns.Add("asset_uuid")
            params = param_ds.Tables(0).NewRow
            params("asset_org_site") = asset_org_site
            params("asset_uuid") = asset_uuid
            param_ds.Tables(0).Rows.Add(params)

            ds = PdO.getAssetAssignmentSummaryList(param_ds)
            If ds.Tables(0).Rows.Count > 0 Then
                If ds.Tables(0).Rows(0).Item("local_aa") = "1" Then
                    retVal = True
                End If
            End If


        Catch ex As Exception
            ' An empty result and an exception both produce False, so a caller cannot tell a
            ' failed lookup from an asset without local alarms.
            retVal = False
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Finds the EAC and EAM on the segment and returns without doing anything if there are none.
    ''' It builds a JSON payload for the action type, inserts one task-queue row, and sends a bus
    ''' sync only after the task is created. Every exception is swallowed.
    ''' </summary>
    Private Sub addToEACTaskQueue(segment_site As String, segment_uuid As String, asset_uuid As String, eam_action_type As Integer, send_bus_interface As Boolean)
        Dim ds As New DataSet

        Try
            ds = PdO.getEACEAMOnSegmentList("", segment_uuid)
            If ds.Tables(0).Rows.Count > 0 Then
                Dim retval_tq_ds As New DataSet, new_tq_ds As New DataSet

                ' Only the first EAM row on the segment is used.
                Dim eam_uuid As String = ds.Tables(0).Rows(0)("eam_uuid").ToString
                Dim eac_uuid As String = ds.Tables(0).Rows(0)("eac_UUID").ToString.Trim
                Dim nowDateTime As DateTime = DateTime.Now.ToUniversalTime
                ' One UTC timestamp serves as both the request time and the last-updated time of
                ' the task.
                Dim gmtNowDateTime As String = General.convertTestDateTimeStandardFormat(nowDateTime.ToString, 0)
                Dim task_uuid As String = ""
                Dim data_value As String = ""

                Select Case eam_action_type
                    ' Removal builds a payload only when the segment has no assets left, so the
                    ' call is expected after the asset has left the segment.
                    Case 0  'remove asset
                        Dim dsAST As New DataSet
                        dsAST = PdO.getAssetsOnSegmentList(segment_site, segment_uuid)
                        If dsAST.Tables.Count > 0 Then
                            If dsAST.Tables(0).Rows.Count = 0 Then
                                ' Payload shape: processRemoveAsset holding dataArea, which holds
                                ' an empty process and RemoveAsset with eam_uuid and asset_uuid.
                                data_value = "{ " _
                                        & "        ""processRemoveAsset"": { " _
                                        & "        ""dataArea"": { " _
                                        & "        ""process"": { }, " _
                                        & "        ""RemoveAsset"": { " _
                                        & " ""eam_uuid"": """ & eam_uuid & """, " _
                                        & " ""asset_uuid"": """ & asset_uuid & """ " _
                                        & "        } " _
                                        & "} " _
                                        & "} " _
                                        & "}"
                            End If
                        End If



                    ' Install builds a payload only when the segment lists at least one asset,
                    ' i.e. after the asset has arrived. asset_org_site in the payload is filled
                    ' from segment_site.
                    Case 1
                        Dim dsAST As New DataSet
                        dsAST = PdO.getAssetsOnSegmentList(segment_site, segment_uuid)
                        If dsAST.Tables.Count > 0 Then
                            If dsAST.Tables(0).Rows.Count > 0 Then
                                data_value = "{ " _
                                        & " ""processInstallAsset"": {" _
                                        & """dataArea"": {" _
                                        & """process"": { }," _
                                        & """InstallAsset"": { " _
                                        & """segment_site"": """ & segment_site & """, " _
                                        & """segment_uuid"": """ & segment_uuid & """, " _
                                        & """eam_uuid"": """ & eam_uuid & """, " _
                                        & " ""asset_org_site"": """ & segment_site & """, " _
                                        & """asset_uuid"": """ & asset_uuid & """ " _
                                        & "} } } " _
                                        & "}"
                            End If
                        End If

                End Select

                ' A removal with no payload means the segment still holds assets, so nothing is
                ' queued. An install with no payload, or any other action type, still queues a row
                ' with an empty data_value.
                If eam_action_type = 0 AndAlso data_value = "" Then Return

                'Adding to the Task queue
                retval_tq_ds = PdO.getEACTaskQueue(System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    System.Reflection.Missing.Value,
                                                    True,
                                                    System.Reflection.Missing.Value)

                ' The queue query returns a table of the right shape. Clearing it and calling
                ' AcceptChanges leaves the new row as the only row, marked Added.
                retval_tq_ds.Tables(0).Rows.Clear()
                retval_tq_ds.AcceptChanges()
                Dim newRowTQ = retval_tq_ds.Tables(0).NewRow
                newRowTQ("eac_uuid") = eac_uuid
                newRowTQ("gmt_request_time") = gmtNowDateTime
                ' The requesting agent is whoever is active in the UI selection, not the agent
                ' that installed the asset.
                newRowTQ("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                newRowTQ("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                newRowTQ("priority") = "1"
                newRowTQ("completed") = "0"
                newRowTQ("gmt_last_updated") = gmtNowDateTime
                ' The last-updated site is the moved asset's org site. The event history rows use
                ' the active segment's site instead.
                newRowTQ("last_upd_db_site") = _originalSite
                newRowTQ("last_upd_db_id") = "1"
                newRowTQ("rstat_type_code") = "1" 'rstat_valid
                newRowTQ("lc_isPending") = "1"
                newRowTQ("eam_action_type") = eam_action_type.ToString
                newRowTQ("data_value") = data_value
                retval_tq_ds.Tables(0).Rows.Add(newRowTQ)

                ' createEACTaskQueue fills new_tq_ds; the first column of its first row is taken
                ' as the new task's uuid.
                PdO.createEACTaskQueue(retval_tq_ds, new_tq_ds)

                If new_tq_ds.Tables(0).Rows.Count > 0 Then
                    task_uuid = new_tq_ds.Tables(0).Rows(0).Item(0).ToString
                    ' The sync message is sent only when a task row actually came back.
                    If send_bus_interface Then
                        sendBusSyncTaskMessage(eac_uuid)
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps a "syncTaskOnly" status message addressed to the EAC in a bodInterface and sends its
    ''' JSON over References.AzureBus. Send failures are ignored.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(eac_uuid As String)
        Try
            Dim post_bodi As New eacDefinitions.bodInterface("syncTaskOnly",
                                          "9.0",
                                          "1.0",
                                          UI.activeSelection.Agent.agent_uuid,
                                          "",
                                          eac_uuid,
                                          "",
                                          "",
                                          "",
                                          """message"" : ""sync status""",
                                          False)
            References.AzureBus.SendMessage(post_bodi.getJsonString)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records history for the source and then the destination segment, each only when that segment
    ''' passes the sg_type_sg_db_site check. Each side uses its own fixed event type id.
    ''' </summary>
    Private Sub addToAssetSegmentHistory(srcSegmentSite As String, src_segment_uuid As String, asset_UUID As String, destSegmentSite As String, dest_segment_uuid As String)
        Dim dsAsset As New DataSet
        Dim asset_user_tag_ident As String = ""
        Dim segment_user_tag_ident As String = ""

        Try
            dsAsset = PdO.getSegment(src_segment_uuid)
            ' Single quotes in the uuid are doubled for the SQL literal. If no asset row comes
            ' back, Rows(0) throws and both history entries are skipped.
            Dim dsAssetInfo As DataSet = PdO.getTableDataList("asset", False, "where uuid='" & Replace(asset_UUID, "'", "''") & "'")
            asset_user_tag_ident = dsAssetInfo.Tables(0).Rows(0).Item("user_tag_ident").ToString

            If dsAsset.Tables(0).Rows.Count > 0 Then
                If dsAsset.Tables(0).Rows(0).Item("sg_type_sg_db_site") = "0000000000000000" Then
                    segment_user_tag_ident = dsAsset.Tables(0).Rows(0).Item("user_tag_ident").ToString
                    addEntryToAssetSegmentHistory(srcSegmentSite, src_segment_uuid, asset_UUID, asset_user_tag_ident, segment_user_tag_ident, "3A45E126-B234-42A0-B3B1-07C29522D02D")
                End If
            End If

            ' dsAsset is reused for the destination lookup; the asset tag found above is shared by
            ' both entries.
            dsAsset = New DataSet
            dsAsset = PdO.getSegment(dest_segment_uuid)
            If dsAsset.Tables(0).Rows.Count > 0 Then
                If dsAsset.Tables(0).Rows(0).Item("sg_type_sg_db_site") = "0000000000000000" Then
                    segment_user_tag_ident = dsAsset.Tables(0).Rows(0).Item("user_tag_ident").ToString
                    addEntryToAssetSegmentHistory(destSegmentSite, dest_segment_uuid, asset_UUID, asset_user_tag_ident, segment_user_tag_ident, "ECC99353-412B-4995-BD71-1CBC6FC16C7C")
                End If
            End If

        Catch ex As Exception
            ' Errors are shown but not rethrown, so a history failure does not stop the caller.
            Debug.DisplayError(ex, "error adding to seg history")
        End Try
    End Sub

    ''' <summary>
    ''' Writes two event rows from one template. The first has the segment as entity (entity_type 1)
    ''' and carries asset info; the second has the asset as entity (entity_type 0) and carries
    ''' segment info.
    ''' </summary>
    Private Sub addEntryToAssetSegmentHistory(segment_site As String, segment_uuid As String, asset_UUID As String, asset_user_tag_ident As String, segment_user_tag_ident As String, event_type_uuid As String)
        Dim ds As New DataSet()

        Try
            Dim nowDateTime As DateTime = Now.ToUniversalTime
            Dim gmtNowDateTime As String = General.convertTestDateTimeStandardFormat(nowDateTime, 0)

            'Asset History
            ds = PdO.getEventHistoryTemplate
            Dim newParentAssetRow = ds.Tables(0).NewRow
            Dim ae_data_value As DataSet = AssetInterface.GetInstance.GenerateEventInfoAssetDataValue(asset_UUID, asset_user_tag_ident)
            newParentAssetRow("data_value") = ae_data_value.GetXml()
            newParentAssetRow("entity_uuid") = segment_uuid
            newParentAssetRow("entity_type") = 1
            newParentAssetRow("event_type_uuid") = event_type_uuid
            newParentAssetRow("event_date") = gmtNowDateTime
            newParentAssetRow("agent_uuid") = UI.activeSelection.agent.agent_uuid
            newParentAssetRow("gmt_last_updated") = gmtNowDateTime
            ' Site and agent come from the current UI selection, not from the segment passed in.
            newParentAssetRow("last_upd_db_site") = UI.activeSelection.segment.segment_site
            newParentAssetRow("last_upd_db_id") = "0"
            newParentAssetRow("rstat_type_code") = "1" 'rstat_valid
            newParentAssetRow("lc_IsPending") = "0"
            ds.Tables(0).Rows.Add(newParentAssetRow)
            ' A False result is only logged; the second record is still attempted.
            Dim suc = PdO.createEventHistory(ds)
            If suc = False Then Debug.WriteLine("couldn't add event seg history")

            'Segment History - removed from asset
            Dim tse_data_value As DataSet = AssetInterface.GetInstance.GenerateEventInfoSegmentDataValue(segment_uuid, segment_user_tag_ident)
            ' The same row is edited in place rather than a new one added. The second create sends
            ' it with only data_value, entity_uuid and entity_type changed.
            newParentAssetRow("data_value") = tse_data_value.GetXml()
            newParentAssetRow("entity_uuid") = asset_UUID
            newParentAssetRow("entity_type") = 0
            suc = PdO.createEventHistory(ds)
            If suc = False Then Debug.WriteLine("couldn't add event asset history")

        Catch ex As Exception
            Debug.DisplayError(ex, "error adding to Event history")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the MTAP link interface from the UI references. If the asset is linked, it asks the
    ''' user and removes the link only on Yes; errors are shown and swallowed.
    ''' </summary>
    Private Sub CheckForMtap()
        Try
            Dim dao As New ZenroLin.belmemex.mtap.MtapLinkDbInterface(ReferenceObjects.CreateReferenceObject(UI))
            Dim asset As New ZenroLin.belmemex.mtap.AssetMtap(_assetUUID, _originalSite, dao)

            ' Now check for MTAP linkage
            If (asset.isLinked()) Then
                Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to Unlink the asset from its currently linked to MTAP ID?"),
                                                             MultiLang.Translate("Unlink MTAP?"),
                                                             MessageBoxButtons.YesNo,
                                                             MessageBoxIcon.Question)
                If (result = Windows.Forms.DialogResult.Yes) Then
                    asset.RemoveLink()
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing triggers OnClosing, which releases the shared form reference.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the shared FormMoveAsset reference, so later code finds no open instance.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        clsFormRef.FormMoveAsset = Nothing
    End Sub

    ''' <summary>
    ''' Loads the source side from ActiveAsset: path label and tooltip, segment type, and this
    ''' asset's install details. Any failure shows an error and disables OK.
    ''' </summary>
    Public Sub init()
        Dim path As String = ""
        Dim displayPath As String


        'create tooltips
        Dim tp As New System.Windows.Forms.ToolTip
        ' The destination tooltip is kept in a field so the update methods can clear and reuse it;
        ' the source tooltip is local.
        _toolTipTo = New System.Windows.Forms.ToolTip
        _updatingTree = False
        _destinationSet = False

        Try

            _orderingSeq = ""

            Me.lblAssetName.Text = ActiveAsset.name

            Me._assetUUID = ActiveAsset.asset_UUID
            _originalSite = ActiveAsset.asset_org_site

            Me._fromSegmentUUID = ActiveAsset.asset_segment_uuid
            Me._fromSiteCode = ActiveAsset.asset_segmentsite
            Me._assetBelmeMexAsTypeID = ActiveAsset.belmemex_as_type_id


            Dim row As DataRow
            ' The label shows the path argument and the tooltip shows the returned display path.
            Dim displayRoot = General.GetDisplayPathIncludingSegment(PdO, _fromSiteCode, _fromSegmentUUID, path)

            displayPath = displayRoot

            lblCurrentPath.Text = path
            tp.SetToolTip(Me.lblCurrentPath, displayPath)
            ' Short.MaxValue is 32767 ms, so the tooltip stays up for about 32.8 seconds.
            tp.AutoPopDelay = Short.MaxValue

            ' GetSegmentTypeCode rethrows, so a missing source segment lands in the catch below
            ' and disables OK.
            _fromSegmentType = GetSegmentTypeCode(_fromSegmentUUID)

            _lastSiteID = _fromSiteCode

            _dsAssetOnSegmentList = PdO.getAssetsOnSegmentList(_fromSiteCode, _fromSegmentUUID)
            ' Indexing with (0) throws when the asset is not in its own segment's list; that also
            ' reaches the catch.
            row = _dsAssetOnSegmentList.Tables(0).Select("asset_UUID ='" & _assetUUID & "' and segment_uuid ='" & _fromSegmentUUID & "'")(0)

            ' DBNull values leave the empty defaults in place.
            If row("installed_by_agent_site") IsNot DBNull.Value Then
                _installedByAgentSite = row("installed_by_agent_site")
            End If

            If row("installed_by_agent_uuid") IsNot DBNull.Value Then
                _installedByAgentUUID = row("installed_by_agent_uuid").ToString
            End If

            ' These two columns are not checked for DBNull; a null value raises a cast error and
            ' takes the error path.
            _lcSessionID = row("lc_active_session_id")
            _gmtInstalled = row("gmt_installed")

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error initializing form"), MultiLang.Translate("Move Asset"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnOK.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Sets the destination from the segment selected in the UI and places the asset at the end. An
    ''' empty display path is treated as a deleted folder: a warning is shown and the navigator
    ''' reloads the asset's current folder.
    ''' </summary>
    Public Sub UpdateLocationFromSegment()
        Dim pathNoTag As String = ""
        Dim displayPath As String
        If _updatingTree Then
            Return
        End If
        ' Snapshot used to restore the destination if anything below throws.
        Dim prevSegmentType As Integer = _toSegmentType
        Dim prevSegmentUUID As String = _toSegmentUUID
        Dim prevSiteCode As String = _toSiteCode
        Dim prevOrderingSeq As String = _orderingSeq
        ' Cleared first, so the deleted-folder path leaves no stale position.
        _orderingSeq = ""

        Try

            _toSegmentType = UI.ActiveSelection.segment.sg_type_code
            _toSegmentUUID = UI.ActiveSelection.segment.segment_uuid
            _toSiteCode = UI.ActiveSelection.segment.segment_site

            Dim displayRoot = General.GetDisplayPathIncludingSegment(PdO, _toSiteCode, _toSegmentUUID, pathNoTag)

            displayPath = displayRoot

            If displayPath = "" Then
                _destinationSet = False
                MessageBox.Show(MultiLang.Translate("This Folder has been deleted"), MultiLang.Translate("Deleted Asset"),
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Dim segment_uuid = ActiveAsset.asset_segment_uuid
                Dim segment_site As String = ActiveAsset.asset_segmentsite
                Try
                    If clsFormRef.FormSiteNavigator IsNot Nothing Then
                        clsFormRef.FormSiteNavigator.ReloadFolder(segment_site, segment_uuid, False)
                    End If
                Catch ex As Exception

                End Try
            Else
                lblNewPath.Text = pathNoTag
                _toolTipTo.RemoveAll()
                _toolTipTo.SetToolTip(Me.lblNewPath, displayPath)
                _toolTipTo.AutoPopDelay = Short.MaxValue

                Try
                    If _lastSiteID <> _toSiteCode Then
                        ' This loads by site only; GetRelativeOrderingSeq reloads the list for the
                        ' destination segment right after.
                        _dsAssetOnSegmentList = PdO.getAssetsOnSegmentList(_toSiteCode)
                        _lastSiteID = _toSiteCode
                    End If
                Catch ex As Exception
                    _orderingSeq = 1
                End Try

                ' No target asset is given, so the position is the end. Example: a segment holding
                ' 3 other assets gives 4; if it holds this asset plus 2 others, the result is 3.
                _orderingSeq = GetRelativeOrderingSeq(_toSegmentUUID, _toSiteCode, asset_uuid:=_assetUUID, asset_org_site:=_originalSite)
                _destinationSet = True
            End If

        Catch ex As Exception
            ' Restores the destination as it was before this call; _destinationSet keeps its
            ' previous value.
            _toSegmentType = prevSegmentType
            _toSegmentUUID = prevSegmentUUID
            _toSiteCode = prevSiteCode
            _orderingSeq = prevOrderingSeq
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the "segment" table has at least one row. Not found and lookup failure
    ''' both return False and show the same message; site_id is not used in the check.
    ''' </summary>
    Private Function CheckParentInDataBase(site_id As String, segment_uuid As String) As Boolean
        Dim ds As DataSet
        Dim ok As Boolean
        Try
            ds = PdO.getSegment(segment_uuid)
            If ds.Tables("segment").Rows.Count < 1 Then
                ok = False
            Else
                ok = True
            End If

        Catch ex As Exception
            ok = False
        End Try

        If ok = False Then
            MessageBox.Show(MultiLang.Translate("The destination location no longer exists."), MultiLang.Translate("Invalid Location"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return ok
    End Function

    ''' <summary>
    ''' Reloads the segment's asset list, replacing the cache, and returns a 1-based insert
    ''' position. Without a target it returns the end; with a target it returns the target's
    ''' position. Any error returns 1.
    ''' </summary>
    Private Function GetRelativeOrderingSeq(ByVal segment_uuid As String, segment_site_id As String, Optional to_asset_UUID As String = "", Optional to_asset_org_site As String = "", Optional asset_uuid As String = "", Optional asset_org_site As String = "") As Integer

        Dim row As DataRow

        Try
            _dsAssetOnSegmentList = PdO.getAssetsOnSegmentList(segment_site_id, segment_uuid)
            ' An empty filter returns every row.
            Dim rows = _dsAssetOnSegmentList.Tables(0).Select("")

            Dim countBeforeOrNew As Integer = 0


            ' The target asset is not specified; put this asset at the end
            If to_asset_UUID = "" Or to_asset_org_site = "" Then
                For Each row In rows
                    ' An asset matches only when both uuid and org site match, so this counts
                    ' every other asset in the segment.
                    If row("asset_UUID").ToString <> asset_uuid Or row("asset_org_site") <> asset_org_site Then
                        countBeforeOrNew = countBeforeOrNew + 1
                    End If
                Next

                Return countBeforeOrNew + 1

            Else

                ' Find the target asset (and set its ordering seq)
                Dim target_ordering_seq As Integer
                ' If the target is not found, target_ordering_seq stays 0.
                For Each row In rows
                    If row("asset_UUID").ToString = to_asset_UUID And row("asset_org_site") = to_asset_org_site Then
                        target_ordering_seq = row("ordering_seq")
                        Exit For
                    End If
                Next

                ' Find all the assets with an ordering seq less than or equal to the target (it may not exist, ugh)
                For Each row In rows
                    ' Counts rows at or before the target, including the target itself. Example:
                    ' ordering_seq values 1,2,3,4 with the target at 3 give 3, taking the target's
                    ' slot. With the target missing, rows with positive seqs do not count.
                    If row("ordering_seq") <= target_ordering_seq Then
                        countBeforeOrNew = countBeforeOrNew + 1
                    End If
                Next

                Return countBeforeOrNew
            End If

        Catch ex As Exception
            ' Any failure, such as a null ordering_seq, places the asset first.
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Sets the destination to the segment of the currently active asset and positions the moved
    ''' asset at that asset. A failure in the first block disables OK and returns with
    ''' _destinationSet unchanged.
    ''' </summary>
    Public Sub UpdateLocationFromAsset()
        Dim path As String
        Dim pathNoTag As String = ""
        Dim displayPath As String
        Dim displayRoot As String
        Dim toAsset_uuid As String = ""
        Dim toAsset_org_site As String = ""

        If _updatingTree Then
            Return
        End If

        Try
            _toSegmentUUID = ActiveAsset.asset_segment_uuid
            _toSiteCode = ActiveAsset.asset_segmentsite
            ' Reads the type from the database; a missing segment throws into the catch below.
            _toSegmentType = GetSegmentTypeCode(_toSegmentUUID)

            toAsset_uuid = ActiveAsset.asset_UUID
            toAsset_org_site = ActiveAsset.asset_org_site

            displayRoot = General.GetDisplayPathIncludingSegment(PdO, _toSiteCode, _toSegmentUUID, pathNoTag)

            displayPath = displayRoot

            path = displayPath
            Me.lblNewPath.Text = pathNoTag

            _toolTipTo.RemoveAll()
            _toolTipTo.SetToolTip(Me.lblNewPath, path)
            _toolTipTo.AutoPopDelay = Short.MaxValue
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error updating to new location"), MultiLang.Translate("Move Asset"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnOK.Enabled = False
            Return


        End Try

        Try
            ' Reloads only when the site changed; GetRelativeOrderingSeq reloads the list for the
            ' segment in any case.
            If _lastSiteID <> _toSiteCode Then
                _dsAssetOnSegmentList = PdO.getAssetsOnSegmentList(_toSiteCode, _toSegmentUUID)
                _lastSiteID = _toSiteCode
            End If
            _orderingSeq = GetRelativeOrderingSeq(_toSegmentUUID, _toSiteCode, to_asset_UUID:=toAsset_uuid, to_asset_org_site:=toAsset_org_site, asset_uuid:=_assetUUID, asset_org_site:=_originalSite)


        Catch ex As Exception
            ' Reached only if the reload fails, since GetRelativeOrderingSeq handles its own
            ' errors; the position falls back to 1.
            _orderingSeq = 1
        Finally
            ' The destination counts as set even when the position fell back to 1.
            _destinationSet = True
        End Try


    End Sub

    ''' <summary>
    ''' Returns sg_type_code from the first row of the segment's "segment" table. A missing row or a
    ''' non-numeric value throws to the caller, and both update paths and init rely on that to reach
    ''' their error handling.
    ''' </summary>
    Private Function GetSegmentTypeCode(segment_uuid As String) As Integer
        Dim sgDS As DataSet
        Dim sg_type_code As Integer

        Try
            sgDS = PdO.getSegment(segment_uuid)
            sg_type_code = CInt(sgDS.Tables("segment").Rows(0).Item("sg_type_code"))

        Catch ex As Exception
            Throw ex

        End Try

        Return sg_type_code
    End Function
End Class
End Namespace
