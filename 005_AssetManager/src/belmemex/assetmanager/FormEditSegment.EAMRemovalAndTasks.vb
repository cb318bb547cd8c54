' Handles removal and task queuing for the segment editing form: it unlinks an EAM from the
' current segment, deletes the channels, measurement locations and schedule links tied to it, and
' records what happened. Most helpers build a small DataSet, either by hand or from a PdO
' template, and pass it to PdO to delete or insert. Several helpers read the form's _segmentUUID,
' _segmentEAMUUID and _segmentSite fields in place of their own arguments. Every Function catches
' exceptions and reports failure as False or an empty string. addToEACTaskQueue stores one queued
' request and then sends a sync message, while addToEAMHistory logs an event without ever stopping
' its caller.
Imports ZenroLin
Imports FarPoint.Win
Imports eacDefinitions
Imports FarPoint.Win.Spread
Imports System.Linq.Expressions
Imports belmemex.util
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.ComponentModel.Design
Imports ProcessLayerDef.BelmemexProcess
Imports ScottPlot.MarkerShapes
Imports SI = Util.SpreadsheetInterface
Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits BelmemexForm

#Region "methods"

    ''' <summary>
    ''' Reads the link rows for the form's current segment and EAM link first. It then optionally
    ''' clears channels and SCM corrections and finally deletes the link rows, returning True only
    ''' when that last delete succeeds.
    ''' </summary>
    Private Function removeEAMFromSegment(ByVal eam_uuid As String, Optional delete_scm_corrections As Boolean = True) As Boolean
        Dim ds As DataSet
        removeEAMFromSegment = True
        Try
            ds = PdO.getEAMOnSegment(_segmentUUID, _segmentEAMUUID.ToString)
            If (delete_scm_corrections = True) Then ' remove scm channel references
                ' If channel removal fails, the method returns False before corrections or the
                ' link itself are touched, so the EAM stays attached.
                If Not removeChannelViaSegment(_segmentUUID) Then Return False ' eam and segment_uuid defined via add/edit eam form
                Dim scm_corrections As New DataSet
                ' The leading empty argument leaves the first optional filter unset, so
                ' corrections are selected by the segment-EAM link id alone.
                scm_corrections = PdO.getSCMCorrections(, _segmentEAMUUID.ToString)
                PdO.removeSCMCorrections(scm_corrections)
            End If
            ' An exception in any earlier step also lands in the Catch and yields False, and steps
            ' already done are not undone.
            removeEAMFromSegment = PdO.removeEAMOnSegment(ds)
        Catch ex As Exception
            removeEAMFromSegment = False
        End Try
    End Function

    ''' <summary>
    ''' Builds a one-row DataSet (table q_belmemex_channel, column UUID) holding the channel id,
    ''' hands it to PdO.removeChannel, then deletes that channel's messages. When the form's
    ''' _channelUUID is empty nothing is deleted and True is still returned.
    ''' </summary>
    Private Function removeChannel(channel_uuid As String) As Boolean
        removeChannel = False
        Try
            If _channelUUID <> "" Then
                Dim ds As New DataSet("delete_channel")
                ds.Tables.Add("q_belmemex_channel")
                ds.Tables(0).Columns.Add("UUID")
                Dim dr As DataRow = ds.Tables(0).NewRow
                dr.Item("UUID") = channel_uuid
                ds.Tables(0).Rows.Add(dr)
                ' AcceptChanges commits the added row, so it no longer reports as Added when the
                ' set is handed over.
                ds.AcceptChanges()
                PdO.removeChannel(ds)
                PdO.removeMsgByChannel(channel_uuid)
            End If

            removeChannel = True
        Catch ex As Exception
            removeChannel = False
        End Try
    End Function

    ''' <summary>
    ''' Deletes each channel returned for the segment one at a time, using the same single-row shape
    ''' as removeChannel, and removes its messages right after. An empty result still returns True;
    ''' an exception partway through leaves earlier channels deleted and returns False.
    ''' </summary>
    Private Function removeChannelViaSegment(segment_uuid As String) As Boolean
        Dim ds As New DataSet
        removeChannelViaSegment = False
        Try
            ds = PdO.getChannelsOnSegment(segment_uuid) 'all channels associated with this segment
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim ds_channel As New DataSet("delete_channel")
                ' Trim removes surrounding whitespace from the id before it is used for both
                ' deletes.
                Dim channel_uuid As String = dr.Item("channel_uuid").ToString.Trim
                ds_channel.Tables.Add("q_belmemex_channel")
                ds_channel.Tables(0).Columns.Add("UUID")
                Dim dr_channel As DataRow = ds_channel.Tables(0).NewRow
                dr_channel.Item("UUID") = channel_uuid
                ds_channel.Tables(0).Rows.Add(dr_channel)
                ds_channel.AcceptChanges()
                PdO.removeChannel(ds_channel)
                PdO.removeMsgByChannel(channel_uuid)
            Next
            removeChannelViaSegment = True
        Catch ex As Exception
            removeChannelViaSegment = False
        End Try
    End Function

    ''' <summary>
    ''' Turns an exception from PdO.removeSegmentMeasLocation into False, so callers can treat this
    ''' step like the other Boolean removal steps.
    ''' </summary>
    Private Function removeSegmentMeasLocationViaSegment(segment_uuid As String) As Boolean
        removeSegmentMeasLocationViaSegment = False
        Try
            removeSegmentMeasLocationViaSegment = PdO.removeSegmentMeasLocation(segment_uuid)
        Catch ex As Exception
            removeSegmentMeasLocationViaSegment = False
        End Try
    End Function
    ''' <summary>
    ''' Collects this segment's connection rows for eam_uuid. Each row with a schedule config id
    ''' becomes a template row keyed by config and segment, and those rows are deleted in one call
    ''' before unattached schedules are cleaned up.
    ''' </summary>
    Private Function removeEAMSchedule(ByVal eam_uuid As String) As Boolean
        Dim ds_es As New DataSet
        removeEAMSchedule = False
        Try
            Dim ds As DataSet
            ds = PdO.getSegmentConnectionInfo(, eam_uuid)
            ' The filter is built by concatenation, for example segment_uuid='<current segment
            ' id>', so only rows for the form's segment are kept.
            Dim dra() As DataRow = ds.Tables(0).Select("segment_uuid='" & _segmentUUID & "'")
            If dra.Length > 0 Then
                ds_es = PdO.getEAMScheduleOnSegmentTemplate
                For Each dr As DataRow In dra
                    ' Rows without a schedule config are skipped, since Guid.Parse throws on an
                    ' empty string and would send the whole method to the Catch.
                    If Not String.IsNullOrEmpty(dr("sched_config_uuid").ToString) Then
                        Dim dr_es As DataRow = ds_es.Tables("q_belmemex_eam_schedule_on_segment").NewRow
                        dr_es("sched_config_uuid") = Guid.Parse(dr("sched_config_uuid").ToString)
                        dr_es("segment_UUID") = Guid.Parse(_segmentUUID)
                        ds_es.Tables("q_belmemex_eam_schedule_on_segment").Rows.Add(dr_es)
                    End If
                Next
                ' The delete runs only when at least one schedule row was added above.
                If ds_es.Tables(0).Rows.Count > 0 Then
                    PdO.removeEAMScheduleOnSegment(ds_es)
                End If
                ' This cleanup runs whenever the segment had matching connection rows, even if no
                ' schedule link was deleted.
                PdO.removeFloatingEAMSchedules()
            End If
            ' Having no matching connection rows still counts as success.
            removeEAMSchedule = True
        Catch ex As Exception
            removeEAMSchedule = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the created queue row, or an empty string if nothing was created or
    ''' anything threw.
    ''' </summary>
    Private Function addToEACTaskQueue(eac_uuid As String, eam_action_type As String, Optional ByVal eam_uuid As String = "", Optional ByVal channel_uuid As String = "") As String
        Dim bodGuid As String = ""
        Dim ds As New DataSet
        Dim ds_result As New DataSet
        Dim gmt_request_time As String = ""
        Dim dtLocal As DateTime
        Dim _data_value As String = ""
        Try
            ' add to EACTaskQueue table
            dtLocal = Now.ToUniversalTime
            ' The UTC time is formatted once, so gmt_request_time and gmt_last_updated hold the
            ' same value.
            gmt_request_time = convertTestDateTimeStandardFormat(dtLocal.ToString, 0)
            ' The fetched set serves only as a template: its rows are cleared and accepted so the
            ' single new row is the only insert, while the column layout stays as PdO returned it.
            ds = PdO.getEACTaskQueue(, , , , , , , , , True, )
            ds.Tables(0).Rows.Clear()
            ds.AcceptChanges()
            Dim dr As DataRow = ds.Tables(0).NewRow
            dr.Item("eac_uuid") = eac_uuid

            If eam_uuid <> "" Then
            End If
            dr.Item("gmt_request_time") = gmt_request_time
            dr.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site
            dr.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
            dr.Item("priority") = "1"
            dr.Item("completed") = "0"
            dr.Item("gmt_last_updated") = gmt_request_time
            dr.Item("last_upd_db_site") = _segmentSite
            dr.Item("last_upd_db_id") = "1"
            dr.Item("rstat_type_code") = "1"
            dr.Item("lc_isPending") = "1"
            dr.Item("eam_action_type") = eam_action_type
            ' Chooses the JSON payload by action code. An unlisted code leaves data_value empty,
            ' and codes 0 and 1 also leave it empty when the segment has no asset.
            Select Case eam_action_type
                Case "0"
                    ' get asset(s) on segment 
                    Dim ds_eam As New DataSet
                    ds_eam = PdO.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
                    If ds_eam.Tables.Count > 0 Then
                        If ds_eam.Tables(0).Rows.Count > 0 Then
                            ' Only the first asset on the segment is used, even when the list
                            ' holds several.
                            _data_value = "{         ""processRemoveAsset"": {         ""dataArea"": {         ""process"": { },         ""RemoveAsset"": {   ""eam_uuid"": """ & eam_uuid _
                             & """,  ""asset_uuid"": """ & ds_eam.Tables(0).Rows(0).Item("asset_UUID").ToString & """  } } } }"
                        End If
                    End If
                Case "1"
                    ' get asset(s) on segment
                    Dim ds_eam As New DataSet
                    ds_eam = PdO.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
                    If ds_eam.Tables.Count > 0 Then
                        If ds_eam.Tables(0).Rows.Count > 0 Then
                            _data_value = "{  ""processInstallAsset"": {""dataArea"": {""process"": { },""InstallAsset"": { ""asset_org_site"": """ & ds_eam.Tables(0).Rows(0).Item("ais_asset_org_site").ToString & """, ""asset_uuid"": """ & ds_eam.Tables(0).Rows(0).Item("asset_UUID").ToString & """ } } } }"
                        End If
                    End If
                Case "2"
                    _data_value = "{""processLinkEAMToSegment"": {""dataArea"": {""process"": { },""linkEAMToSegment"": {""eam_uuid"": """ & eam_uuid & """ , ""segment_site"" : """ & _segmentSite & """, ""segment_uuid"": """ & _segmentUUID & """ } } } }"
                Case "3"
                    _data_value = "{""processUnlinkEAMFromSegment"": {""dataArea"": {""process"": { },""UnlinkEAMFromSegment"": {""eam_uuid"": """ & eam_uuid & """ , ""segment_site"" : """ & _segmentSite & """, ""segment_uuid"": """ & _segmentUUID & """ } } } }"
                Case "4"
                    _data_value = "{  ""processEAMScheduleUpdate"": {""dataArea"": {""process"": { },""eamScheduleUpdate"": {} } } }"
                    ' The payload still describes a schedule update, but the stored action code
                    ' becomes 1, as the note says.
                    dr.Item("eam_action_type") = "1" 'set to installAsset since the eacBridge doesn't know about 4
            End Select

            dr.Item("data_value") = _data_value
            ds.Tables(0).Rows.Add(dr)

            PdO.createEACTaskQueue(ds, ds_result)
            ' The first column of the first result row is taken as the new id, and the sync
            ' message is sent only after that, so a failed insert signals nothing.
            If ds_result.Tables(0).Rows.Count > 0 Then
                bodGuid = ds_result.Tables(0).Rows(0).Item(0).ToString
                ' send out a bus message so eacBridge picks up the SyncTaskRoute command
                sendBusSyncTaskMessage(eac_uuid)
            End If

        Catch ex As Exception
            bodGuid = ""
        End Try
        Return bodGuid
    End Function

    ''' <summary>
    ''' Sends a sync-only message addressed to the EAC over the bus. Any failure is swallowed, so
    ''' addToEACTaskQueue still returns the new id even when no message went out.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(eac_uuid As String)
        Try
            Dim intf As New bodInterface("syncTaskOnly", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""", False)
            References.AzureBus.SendMessage(intf.getJsonString)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes one history row for an EAM event and stamps the same UTC time into event_date and
    ''' gmt_last_updated. Failures are only logged.
    ''' </summary>
    Private Sub addToEAMHistory(eam_uuid As String, data_value As String, action_type As Integer)
        Try
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim gmt_request_time As String
            Dim dateTimeLOCAL As Date
            dateTimeLOCAL = Now.ToUniversalTime
            gmt_request_time = convertTestDateTimeStandardFormat(dateTimeLOCAL, 0)
            ds = PdO.getEAMHistoryTemplate
            dr = ds.Tables(0).NewRow
            dr.Item("eam_UUID") = eam_uuid
            dr.Item("event_date") = gmt_request_time
            dr.Item("action_type") = action_type ' 0=insert/create, 1=update, 2=delete.
            dr.Item("data_value") = data_value
            dr.Item("org_agent_site") = UI.activeSelection.agent.agent_org_site
            dr.Item("agent_uuid") = UI.activeSelection.agent.agent_uuid
            dr.Item("gmt_last_updated") = gmt_request_time
            dr.Item("last_upd_db_site") = _segmentSite
            dr.Item("last_upd_db_id") = "0"
            dr.Item("rstat_type_code") = "1"
            dr.Item("lc_IsPending") = "0"
            ds.Tables(0).Rows.Add(dr)
            Dim rc As Object = PdO.createEAMHistory(ds)
            ' A False result goes to debug output only; the caller is not told.
            If rc = False Then Debug.WriteLine("couldn't add eam history")
        Catch ex As Exception
            Debug.DisplayError(ex, "error adding to eam history")
            ' continue on regardless if eam history is written
        End Try
    End Sub

#End Region


End Class
End Namespace
