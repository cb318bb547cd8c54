' Queues work for an EAC task processor and opens warning-setting dialogs for the asset shown in
' the test history form. Two methods queue a task. Each finds the segment's EAM and then the first
' EAC linked to that EAM, fills a new row from a queue template dataset, hands it to
' _pdo.transferEACTaskQueue and then posts a "syncTaskOnly" message on _azureBus. The warning
' methods set the pdo and ui references on _assetInterface before they open a dialog. All of them
' read shared form state such as _ui.activeSelection and the asset identity fields.
Imports System.Drawing.Printing
Imports AssetManager.StringLib
Imports AssetManager.UserInterfaceUtils
Imports AssetManager.UserInterfaceUtils.TestHistory
Imports AssetManager.UserInterfaceUtils.TestHistoryAlarms
Imports AssetManager.ChartUtility
Imports App = System.Windows.Forms.Application
Imports CT = AssetManager.My.Resources.CommonTerms
Imports MD = belteDor.modDefinitions
Imports MG = belmemex.util.MultiLang
Imports DT = AssetManager.My.Resources.DataTerms


Namespace belmemex.assetmanager
Partial Class FormTestHistory

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Queues a "getHistoryChart" request for the selected asset, section and test type over the
    ''' given event range. The segment must have at least one asset. Every exception is caught and
    ''' dropped, so a failed lookup queues nothing and the user sees nothing.
    ''' </summary>
    Public Sub TestHistoryDateRangeTask(min_gmt_event As String, max_gmt_event As String)
        Dim ds_work As New DataSet
        Dim ds_eam_activity As New DataSet
        Dim ds_task_queue_Template As New DataSet
        Dim dr_eac_task_queue As DataRow
        ' One GUID goes into both the body and the row's task_uuid column, which ties the message
        ' to its queue row.
        Dim task_uuid As Guid = System.Guid.NewGuid()
        Dim bodTaskQueue As String = ""
        Dim gmt_request_time As String = ""
        Dim eam_uuid As String = ""
        Dim task_element As String = ""
        Dim eac_uuid As String = ""

        Try 'See if we can add an EAC Task to the task_queue
            Dim utc_time As DateTime = DateTime.Now.ToUniversalTime

            ' The time is taken in UTC. The same string also fills gmt_last_updated further down.
            gmt_request_time = Global.belmemex.util.General.convertTestDateTimeStandardFormat(utc_time.ToString(), 0)

            ds_work = _pdo.getAssetsOnSegmentList(_ui.activeSelection.Segment.segment_site, _
                                                      _ui.activeSelection.Segment.segment_uuid)
            ' Only the asset count is checked. The EAM and EAC lookups below read Rows(0)
            ' unchecked, so a segment with no EAM or EAC throws here and lands in the empty Catch.
            If ds_work.Tables(0).Rows.Count > 0 Then
                ds_work = New DataSet
                ds_work = _pdo.getEAMOnSegment(_ui.activeSelection.Segment.segment_uuid)
                ' If the segment has several EAMs, or the EAM has several EACs, only the first row
                ' of each is used.
                eam_uuid = ds_work.Tables(0).Rows(0).Item("eam_uuid").ToString
                ds_work = New DataSet
                ds_work = _pdo.getEAMOnEACList(eam_uuid)
                eac_uuid = ds_work.Tables(0).Rows(0).Item("eac_UUID").ToString
                'Set the bod values
                bodTaskQueue += """task_uuid"" : """ & task_uuid.ToString() + """, "
                bodTaskQueue &= "" & """asset_uuid"" : """ & _ui.activeSelection.asset.asset_uuid & """, "
                bodTaskQueue &= "" & """section_id"" : """ & _ui.activeSelection.TestHistory.belmemex_as_sect_id & """, "
                bodTaskQueue &= "" & """test_type_id"" : """ & _ui.activeSelection.TestHistory.test_type_id & """, "

                bodTaskQueue += """min_gmt_event"" : """ + min_gmt_event + """, "
                bodTaskQueue += """max_gmt_event"" : """ + max_gmt_event + """, "

                bodTaskQueue += """message"" : ""getHistoryChart"" "
                ' The JSON string of this bod, not the raw fragment, becomes the row's data_value.
                Dim btask As eacDefinitions.bodInterface = New eacDefinitions.bodInterface("getHistoryChart", "9.0", "1.0",
                                                                                           _ui.activeSelection.Agent.agent_uuid,
                                                                                           "", "", "", "", "", bodTaskQueue, False)

                'default the eac_task_queue table (should have one row)
                ds_task_queue_Template = _pdo.getEACTaskQueueTemplate()
                ' NewRow gives a row with the template table's columns. The row stays detached
                ' until Rows.Add.
                dr_eac_task_queue = ds_task_queue_Template.Tables(0).NewRow
                dr_eac_task_queue.Item("task_uuid") = task_uuid.ToString()
                dr_eac_task_queue.Item("eac_uuid") = eac_uuid
                dr_eac_task_queue.Item("gmt_request_time") = gmt_request_time
                ' The section column is fixed at "1", even though the body carries the selected
                ' section id.
                dr_eac_task_queue.Item("belmemex_as_sect_id") = "1"
                dr_eac_task_queue.Item("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
                dr_eac_task_queue.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                dr_eac_task_queue.Item("segment_uuid") = _ui.activeSelection.Segment.segment_uuid
                ' This task uses priority "0" and eam_action_type "1". The baseline task below
                ' uses "1" and "0".
                dr_eac_task_queue.Item("priority") = "0"
                dr_eac_task_queue.Item("completed") = "0"
                dr_eac_task_queue.Item("gmt_last_updated") = gmt_request_time
                dr_eac_task_queue.Item("last_upd_db_site") = _ui.activeSelection.Segment.segment_site
                dr_eac_task_queue.Item("last_upd_db_id") = "1"
                dr_eac_task_queue.Item("rstat_type_code") = "1"
                dr_eac_task_queue.Item("lc_isPending") = "1"
                dr_eac_task_queue.Item("eam_action_type") = "1"
                dr_eac_task_queue.Item("data_value") = btask.getJsonString
                ds_task_queue_Template.Tables(0).Rows.Add(dr_eac_task_queue)
                _pdo.transferEACTaskQueue(ds_task_queue_Template)
                ' The sync message is posted only if the template table still holds rows after the
                ' transfer.
                If ds_task_queue_Template.Tables(0).Rows.Count > 0 Then
                    ' Builds the same message that sendBusSyncTaskMessage builds.
                    Dim b_task As eacDefinitions.bodInterface = New eacDefinitions.bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid,
                                                                                                "", "", "", "", "", """message"" : ""sync status""", False)
                    _azureBus.SendMessage(b_task.getJsonString)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reloads all tests, then writes the current test location back to the right tab state and to
    ''' the selected test control. showAllTests runs first so the later steps reach the rebuilt
    ''' controls.
    ''' </summary>
    Private Sub RefreshTests(Optional get_test_from_database As Boolean = True)
        showAllTests(False, get_test_from_database)
        ' The selected left tab index picks the history, and _viewedTests maps it to the index of
        ' the viewed test control within that tab.
        Dim historyID As Integer = _leftTabControl.SelectedIndex
        Dim testID As Integer = _viewedTests(historyID)
        ComboBoxTestLocation.Text = _testLocName
        _rightTabAttribs.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex
        ' Tag is accessed late-bound, so its object must expose testLocSelectedIndex or this
        ' throws at run time.
        _leftTabControl.Controls(historyID).Controls(0).Controls(testID).Tag.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex

    End Sub
    ''' <summary>
    ''' Has no Try block, unlike the template variants below, so any error goes to the caller.
    ''' </summary>
    Private Sub ViewAssetWarnings()

        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showWarningSettings(False, _assetOrgSiteVal, _assetUUIDVal, _assetName, _asDBID, _asDBSite, _asTypeCode)
    End Sub
    ''' <summary>
    ''' Queues a "downsyncAssetBaselines" task for the given asset. Unlike the date-range task, it
    ''' requires only an EAM row on the segment, not any assets. Exceptions are caught and dropped.
    ''' </summary>
    Private Sub addToBaselineEACTaskQueue(asset_uuid As String)

        Dim eam_uuid As String = ""
        Dim eac_uuid As String = ""
        Dim task_element As String = ""
        Dim ds_work As New DataSet
        Dim ds_task_queue_Template As New DataSet
        Dim ds_eam_activity As New DataSet
        Dim ds_eac_task_queue As New DataSet
        Dim bodTaskQueue As String = ""
        Dim gmt_request_time As String = ""
        Dim eac_task_element As String = ""
        Dim utc_time As DateTime
        Dim task_uuid As Guid = System.Guid.NewGuid()

        Try 'See if we can add an EAC Task to the task_queue

            utc_time = DateTime.Now.ToUniversalTime
            gmt_request_time = Global.belmemex.util.General.convertTestDateTimeStandardFormat(utc_time.ToString(), 0)
            ds_work = _pdo.getEAMOnSegment(_ui.activeSelection.Segment.segment_uuid)
            If ds_work.Tables(0).Rows.Count > 0 Then
                eam_uuid = ds_work.Tables(0).Rows(0).Item("eam_uuid").ToString
                ds_work = New DataSet
                ds_work = _pdo.getEAMOnEACList(eam_uuid)
                eac_uuid = ds_work.Tables(0).Rows(0).Item("eac_UUID").ToString

                'Set the bod values
                bodTaskQueue = "{  ""downsyncAssetBaselines"": {" +
                                    """dataArea"": {""downsync"": { }," +
                                                """AssetBaselines"": { ""asset_uuid"": """ + asset_uuid + """ } } } }"

                ' Clearing the rows and calling AcceptChanges leaves an empty table with the queue
                ' columns and no pending changes. The dataset passed on then holds only the new
                ' row, in the Added state.
                ds_task_queue_Template = _pdo.getEACTaskQueue(, , , , , , , , , True, )
                ds_task_queue_Template.Tables(0).Rows.Clear()
                ds_task_queue_Template.AcceptChanges()
                Dim dr_eac_task_queue As DataRow = ds_task_queue_Template.Tables(0).NewRow
                dr_eac_task_queue.Item("task_uuid") = task_uuid.ToString()
                dr_eac_task_queue.Item("eac_uuid") = eac_uuid
                dr_eac_task_queue.Item("eam_uuid") = eam_uuid
                dr_eac_task_queue.Item("gmt_request_time") = gmt_request_time
                dr_eac_task_queue.Item("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
                dr_eac_task_queue.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                dr_eac_task_queue.Item("priority") = "1"
                dr_eac_task_queue.Item("completed") = "0"
                dr_eac_task_queue.Item("gmt_last_updated") = gmt_request_time
                dr_eac_task_queue.Item("last_upd_db_site") = _ui.activeSelection.Segment.segment_site
                dr_eac_task_queue.Item("last_upd_db_id") = "1"
                dr_eac_task_queue.Item("rstat_type_code") = "1"
                dr_eac_task_queue.Item("lc_isPending") = "1"
                dr_eac_task_queue.Item("eam_action_type") = "0"
                ' Stores the raw body, not a bodInterface string. For asset_uuid "A1" it reads {
                ' "downsyncAssetBaselines": {"dataArea": {"downsync": { },"AssetBaselines": {
                ' "asset_uuid": "A1" } } } }.
                dr_eac_task_queue.Item("data_value") = bodTaskQueue
                ds_task_queue_Template.Tables(0).Rows.Add(dr_eac_task_queue)
                _pdo.transferEACTaskQueue(ds_task_queue_Template)
                ' Sent with no row-count check. It is skipped only if an earlier step threw.
                sendBusSyncTaskMessage()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Needs _ui.activeSelection.Agent to be set, because the agent uuid addresses the message.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage()
        Dim btask As eacDefinitions.bodInterface = New eacDefinitions.bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid,
                                                                                   "", "", "", "", "", """message"" : ""sync status""", False)
        _azureBus.SendMessage(btask.getJsonString)
    End Sub
    ''' <summary>
    ''' Assigns warnings and then refreshes the asset and global check menus. If the assignment
    ''' throws, the refresh is skipped and an error box is shown.
    ''' </summary>
    Private Sub ViewAssetTemplateWarningSettings()
        Try
            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            _assetInterface.assignWarningsToAsset(_assetOrgSiteVal, _assetUUIDVal, _asDBSite, _asDBID, _asTypeCode)
            refreshAssetAndGlobalCheckMenu()
        Catch ex As Exception
            MessageBox.Show(MG.Translate("There was an error in setting Warning Template."), MG.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub ViewGlobalTemplateWarningSettings()
        Try
            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            ' Me is passed so the template dialog can work with this form.
            _assetInterface.templateWarningSettingsAsset(_asDBSite, _asDBID, _asTypeCode, Me, _assetUUIDVal, _assetOrgSiteVal, _assetName)
        Catch ex As Exception
            MessageBox.Show(MG.Translate("There was an error in setting Warning Template."), MG.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ViewModelTemplateWarningSettings()
        Try
            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            ' Same pattern with the model template. Its error text names the model template.
            _assetInterface.modelWarningSettingsAsset(False, _assetOrgSiteVal, _assetUUIDVal, _asDBSite, _asDBID, _asTypeCode, _assetName)
        Catch ex As Exception
            MessageBox.Show(MG.Translate("There was an error in setting Model Template."), MG.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
End Namespace
