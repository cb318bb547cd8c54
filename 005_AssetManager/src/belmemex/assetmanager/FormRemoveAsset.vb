' Handles the confirmation and deletion of the active asset. formInitialize copies the asset's
' identifiers from ActiveAsset into private fields, and the OK handler works only from those
' fields. It first chooses a prompt based on the application mode and the asset's pending flag. If
' confirmed, it removes schedules (on newer databases), then messages, then the asset itself.
' After a successful delete it queues a removal task for the segment's EAC, writes segment and
' asset event history, clears ActiveAsset and refreshes any open navigator, watch list, model
' manager and template forms.
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class FormRemoveAsset
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Asset and segment identifiers captured by formInitialize; they must be set before OK is
    ''' clicked, because the delete calls and follow-up records all use them.
    ''' </summary>
    Dim _assetUUID As String
    Dim _segmentUUID As String
    Dim _siteID As String
    Dim _assetOrgSite As String

#Region "events"

    ''' <summary>
    ''' Passes the shared references to BelmemexForm together with a True flag, then builds the
    ''' designer controls.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim agentNameDataSet As DataSet
        Dim success, isOK As Boolean
        Dim response As DialogResult

        ' Fetches the asset before anything is removed. The "asset" table must contain at least
        ' one row, because row 0 is read here and again after the delete for its user_tag_ident.
        agentNameDataSet = PdO.getAssetsList(_assetOrgSite, _assetUUID)
        ' In Field Tester mode a non-null lc_isPending decides what is allowed. Values "0" and "2"
        ' block the delete with an information box, while "1" offers a local-only delete. A null
        ' value in Field Tester mode falls to the Else branch and is blocked as well.
        If ((Ui.activeSelection.appMode = AppMode.FieldTester) And Not agentNameDataSet.Tables("asset").Rows(0).Item("lc_isPending") Is DBNull.Value) Then
            Dim pendingStr = agentNameDataSet.Tables("asset").Rows(0).Item("lc_isPending").ToString

            If pendingStr = "0" OrElse pendingStr = "2" Then
                response = DialogResult.No
                MessageBox.Show(MultiLang.Translate("This motor exists on the network already, please remove this asset via the datasync window while logged onto the network"), MultiLang.Translate("Delete Asset"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf pendingStr = "1" Then ' In process, so remove in local only
                response = MessageBox.Show(MultiLang.TranslateFormat("This asset will be deleted from your local machine. This will result in loss of all data associated with this asset. {0}Do you want to remove this asset?", ControlChars.Cr), MultiLang.Translate("Delete Asset"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            End If
        Else
            If Ui.activeSelection.appMode <> AppMode.FieldTester Then
                response = MessageBox.Show(MultiLang.Translate("Do you want to delete this asset?"), MultiLang.Translate("Delete Asset"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Else
                response = DialogResult.No
                MessageBox.Show(MultiLang.Translate("This motor exists on the network already. Please remove this asset via the datasync window while logged onto the network"), MultiLang.Translate("Delete Asset"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' Every blocked path sets response to No, so the form closes here without touching the
        ' database.
        If response = DialogResult.No Then
            Close()
            Return
        End If

        Dim dbg As String = ""
        Try

            Cursor = Cursors.WaitCursor

            ' Only the part of DBVersion before the first dot is compared. For example, "1004.2"
            ' gives 1004, so schedule and schedule-config rows are removed, while "1003.9" gives
            ' 1003 and skips both with success set True.
            Dim dbver As Integer = Ui.activeselection.DBVersion.ToString.Split("."c)(0)

            If dbver > 1003 Then
                dbg += "Pdo.removeAsScheduleByAsset" & Environment.NewLine
                ' Each removal step runs only if the previous one succeeded, and the asset row is
                ' removed last. A failure at any step therefore leaves the asset itself in place.
                success = PdO.removeAsScheduleByAsset(_assetOrgSite, _assetUUID)

                dbg += "Pdo.removeAsScheduleConfigByAsset" & Environment.NewLine
                If success Then success = PdO.removeAsScheduleConfigByAsset(_assetOrgSite, _assetUUID)
            Else
                dbg += "ui.activeselection.DBVersion < 1003" & Environment.NewLine
                success = True
            End If


            If success Then
                dbg += "Pdo.removeMsgByAsset" & Environment.NewLine
                success = PdO.removeMsgByAsset(_assetOrgSite, _assetUUID)
            End If

            If Not success Then
                isOK = False
            Else

                'removes from db
                dbg += "Pdo.removeAsset" & Environment.NewLine
                isOK = PdO.removeAsset(_assetOrgSite, _assetUUID)
                dbg += "done try 1" & Environment.NewLine
            End If
        Catch ex As Exception
            DisplayError(ex, "Error Removing asset")
            isOK = False
        End Try
        Me.Cursor = Cursors.Default

        If isOK Then
            ' Both follow-up writes use the cached site and segment fields. The tag passed to the
            ' history comes from the row read before the delete.
            addToEACTaskQueue(_siteID, _segmentUUID, _assetOrgSite, _assetUUID) 'agent will eventually send a async request to all eacs, want them to remove the asset from thier lists.

            addToAssetSegmentHistory(_siteID, _segmentUUID, _assetUUID, agentNameDataSet.Tables("asset").Rows(0).Item("user_tag_ident"))

            ' Clears every identifying field of the active asset. The selection is then switched
            ' to its segment just below, so later screens show the segment, not the removed asset.
            With ActiveAsset
                .name = Nothing
                .asset_org_site = Nothing
                .as_db_site = Nothing
                .as_db_id = Nothing
                .as_type_code = Nothing
                .lc_aa_tmp_id = Nothing
                .lc_aa_local_as = Nothing
                .asset_UUID = Nothing
                .asset_segment_uuid = Nothing
                .asset_segmentsite = Nothing
            End With


            UI.activeSelection.nodeType = "segment"

            ' Each open companion form is refreshed only if clsFormRef still holds it. The watch
            ' list entry is removed only in Field Tester mode.
            If Not clsFormRef.FormSiteNavigator Is Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolder(_siteID, _segmentUUID, False)
            End If

            If Not clsFormRef.FormWatchList Is Nothing And UI.activeSelection.appMode = AppMode.FieldTester Then
                clsFormRef.FormWatchList.removeAndSaveSelectedAssetFromList()
            End If

            If Not clsFormRef.FormModelManager Is Nothing Then
                clsFormRef.FormModelManager.setAssetList("", True)
            End If

            If Not clsFormRef.ManageTemplates Is Nothing Then
                clsFormRef.ManageTemplates.setAssetList("", True)
            End If

            MessageBox.Show(MultiLang.Translate("Delete has been completed."), MultiLang.Translate("Delete Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim msg As String
            If success Then
                msg = MultiLang.Translate("Delete was unsuccessful.")
            Else
                msg = MultiLang.TranslateFormat("Unable to delete asset messages. {0}Delete cancelled.", ControlChars.Lf)
            End If
            MessageBox.Show(msg, MultiLang.Translate("Delete Unsuccessful"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Targets only the first EAC returned for the segment and does nothing when there is none. Any
    ''' exception is caught and discarded, so a failure here never changes the "Delete has been
    ''' completed" outcome shown by the caller.
    ''' </summary>
    Private Sub addToEACTaskQueue(ByVal segmentSite As String, ByVal segment_uuid As String, ByVal asset_org_site As String, ByVal asset_uuid As String)
        Dim eacDataSet As New DataSet
        Dim eacTaskQueueDataSet As DataSet
        Dim taskQueueUUID As String
        Try
            eacDataSet = PdO.getEACEAMOnSegmentList("", segment_uuid)
            If eacDataSet.Tables(0).Rows.Count > 0 Then
                Dim eacUUID As String = eacDataSet.Tables(0).Rows(0).Item("eac_UUID").ToString.Trim
                Dim eamUUID As String = eacDataSet.Tables(0).Rows(0).Item("eam_uuid").ToString
                Dim dataValue As String
                taskQueueUUID = ""
                eacTaskQueueDataSet = New DataSet
                Dim taskQueueResultsDataSet As New DataSet
                Dim date_time As DateTime = DateTime.Now.ToUniversalTime
                ' The request time is the current UTC time converted through
                ' General.convertTestDateTimeStandardFormat. The same string is used for both
                ' gmt_request_time and gmt_last_updated.
                Dim gmt_date_time As String = General.convertTestDateTimeStandardFormat(date_time.ToString, 0)

                ' Builds a JSON request of the form
                ' {"processRemoveAsset":{"dataArea":{"process":{},"RemoveAsset":{"eam_uuid":…,"asset_uuid":…}}}}.
                ' It is stored in the task's data_value column.
                dataValue = "{" & _
                    "         ""processRemoveAsset"": {" & _
                    "         ""dataArea"": {" & _
                    "         ""process"": { }," & _
                    "         ""RemoveAsset"": { " & _
                    " ""eam_uuid"": """ & eamUUID & """," & _
                    "  ""asset_uuid"": """ & asset_uuid & """" & _
                    "         }" & _
                    " }" & _
                    " }" & _
                    " }"

                ' The dataset is used only for its table layout: existing rows are cleared and
                ' AcceptChanges is called. As a result, the single new row, in the Added state, is
                ' what createEACTaskQueue receives.
                eacTaskQueueDataSet = PdO.getEACTaskQueue(, , , , , , , , , True, )
                eacTaskQueueDataSet.Tables(0).Rows.Clear()
                eacTaskQueueDataSet.AcceptChanges()
                Dim myTaskQueueRow As DataRow = eacTaskQueueDataSet.Tables(0).NewRow
                myTaskQueueRow.Item("eac_uuid") = eacUUID
                myTaskQueueRow.Item("gmt_request_time") = gmt_date_time
                ' The results are routed back to the current agent's site and id.
                ' last_upd_db_site, by contrast, is set to the segment site that the caller passed
                ' in.
                myTaskQueueRow.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site 'the site this eac is going to, want the results back...does not need to be the eac's segment site
                myTaskQueueRow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                myTaskQueueRow.Item("priority") = "1"
                myTaskQueueRow.Item("completed") = "0"
                myTaskQueueRow.Item("gmt_last_updated") = gmt_date_time
                myTaskQueueRow.Item("last_upd_db_site") = segmentSite
                myTaskQueueRow.Item("last_upd_db_id") = "1"
                myTaskQueueRow.Item("rstat_type_code") = "1"
                myTaskQueueRow.Item("lc_isPending") = "1"
                myTaskQueueRow.Item("eam_action_type") = "7"
                myTaskQueueRow.Item("data_value") = dataValue

                eacTaskQueueDataSet.Tables(0).Rows.Add(myTaskQueueRow)
                PdO.createEACTaskQueue(eacTaskQueueDataSet, taskQueueResultsDataSet)

                ' The first column of the first result row is read as the new task's identifier,
                ' when one is returned.
                If taskQueueResultsDataSet.Tables(0).Rows.Count > 0 Then
                    taskQueueUUID = taskQueueResultsDataSet.Tables(0).Rows(0).Item(0).ToString()
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Writes two event history records from one template dataset. The first has entity type 1 for
    ''' the segment and carries the asset's id and tag. The second has entity type 0 for the asset
    ''' and carries the segment's id and name. Both are skipped when no EAM is found on the segment.
    ''' </summary>
    Private Sub addToAssetSegmentHistory(ByVal segment_site As String, ByVal segment_uuid As String, ByVal asset_UUID As String, ByVal asset_user_tag_ident As String)
        Dim EAMDataSet As New DataSet
        Try
            EAMDataSet = PdO.getEAMOnSegment(segment_uuid)
            If EAMDataSet.Tables(0).Rows.Count > 0 Then
                Dim segmentDataSet As DataSet
                segmentDataSet = New DataSet
                Dim dataValueDataSet As DataSet
                Dim segmentDataRow As DataRow


                Dim UTCDate As DateTime = Now.ToUniversalTime
                Dim strDate As String = General.convertTestDateTimeStandardFormat(UTCDate, 0)

                'add event history segment
                segmentDataSet = PdO.getEventHistoryTemplate()
                ' The row is filled from the event history template and dated with the UTC time
                ' formatted the same way as the task queue entry.
                segmentDataRow = segmentDataSet.Tables(0).NewRow
                dataValueDataSet = AssetInterface.GetInstance().GenerateEventInfoAssetDataValue(asset_UUID, asset_user_tag_ident)
                segmentDataRow.Item("data_value") = dataValueDataSet.GetXml
                segmentDataRow.Item("event_type_uuid") = "3A45E126-B234-42A0-B3B1-07C29522D02D" 'remove from segment
                segmentDataRow.Item("event_date") = strDate
                segmentDataRow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                segmentDataRow.Item("entity_uuid") = segment_uuid
                segmentDataRow.Item("entity_type") = 1
                segmentDataRow.Item("gmt_last_updated") = strDate
                segmentDataRow.Item("last_upd_db_site") = UI.activeSelection.segment.segment_site
                segmentDataRow.Item("last_upd_db_id") = "0"
                segmentDataRow.Item("rstat_type_code") = "1"
                segmentDataRow.Item("lc_IsPending") = "0"
                segmentDataSet.Tables(0).Rows.Add(segmentDataRow)
                If PdO.createEventHistory(segmentDataSet) Then
                    Debug.WriteLine("couldn't add event seg history")
                End If

                'add event history for asset
                dataValueDataSet = AssetInterface.GetInstance().GenerateEventInfoSegmentDataValue(segment_uuid, UI.activeSelection.segment.name)
                ' The second record reuses the dataset and the row already added to it. Only
                ' data_value, entity_uuid and entity_type are overwritten before the same dataset
                ' is submitted again.
                segmentDataSet.Tables(0).Rows(0).Item("data_value") = dataValueDataSet.GetXml
                segmentDataRow.Item("entity_uuid") = asset_UUID
                segmentDataRow.Item("entity_type") = 0 'entity is an asset
                If PdO.createEventHistory(segmentDataSet) Then
                    Debug.WriteLine("couldn't add event asset history")
                End If
            End If

        Catch ex As Exception
            DisplayError(ex, "error adding to seg history")
        End Try

    End Sub
    ''' <summary>
    ''' Releases the global reference so another FormRemoveAsset can be opened later.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        clsFormRef.FormRemoveAsset = Nothing

    End Sub


#End Region

#Region "methods"

    ''' <summary>
    ''' Must run before the form is used: it fills the identifier fields from ActiveAsset and shows
    ''' the asset name and a tooltip for its path. If anything throws, the OK button is disabled so
    ''' no delete can start with incomplete identifiers.
    ''' </summary>
    Sub formInitialize()

        Dim errString As String = ""
        Dim currentDirectory As String
        _toolTip1 = New ToolTip()
        Try


            ' In Field Tester mode the user is warned up front that a local delete does not reach
            ' the network database.
            If UI.activeSelection.appMode = AppMode.FieldTester Then
                MessageBox.Show(MultiLang.Translate("Deleting an asset while on the Local Database in Field Tester Mode will NOT delete the asset from Network Database. To delete the asset permanently from the Network you must delete it while logged into the Network Database."), MultiLang.Translate("Field Tester Asset Deletion"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            lblAssetName.Text = ActiveAsset.name
            _assetUUID = ActiveAsset.asset_UUID
            _assetOrgSite = ActiveAsset.asset_org_site
            _segmentUUID = ActiveAsset.asset_segment_uuid
            _siteID = ActiveAsset.asset_segmentsite
            currentDirectory = General.GetDisplayPathIncludingSegment(PdO, _siteID, _segmentUUID, errString)
            lblCurrentPath.Text = errString
            _toolTip1.SetToolTip(Me.lblCurrentPath, currentDirectory)
            ' 32767 ms keeps the full path tooltip visible for roughly 33 seconds before it hides.
            _toolTip1.AutoPopDelay = 32767
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error initializing form"), MultiLang.Translate("Delete Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnOK.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Reads sg_type_code from the first row of the "segment" table returned for the given segment
    ''' id. It throws if that table has no row.
    ''' </summary>
    Private Function GetSegmentTypeCode(ByVal segment_uuid As String) As Integer
        Dim segmentDataSet As DataSet
        Dim segmentTypeCode As Integer

        segmentDataSet = PdO.getSegment(segment_uuid)
        segmentTypeCode = segmentDataSet.Tables("segment").Rows(0).Item("sg_type_code")

        Return segmentTypeCode
    End Function

#End Region


#Region "declarations"
    ''' <summary>
    ''' Created anew in formInitialize and used only for the path label's tooltip.
    ''' </summary>
    Private _toolTip1 As ToolTip
#End Region

End Class
End Namespace
