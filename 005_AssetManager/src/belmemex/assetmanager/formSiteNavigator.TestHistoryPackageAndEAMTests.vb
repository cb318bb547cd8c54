Option Explicit On

Imports System.Configuration
Imports belmemex.util
Imports eacDefinitions

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits BelmemexForm

    ''' <summary>
    ''' gets a history package for a period preceding and after to obtain baselines.
    ''' </summary>
    ''' <param name="dt_param_tests_previous">previous dates for baseline</param>
    ''' <param name="dt_param_tests_after">date for baseline generation after</param>
    ''' <remarks>this sends up a package to obtain ALL records for this period. It is different from
    ''' just selection a mediation rule, and executing it.</remarks>
    Public Sub getTestHistoryPackage(ByVal dt_param_tests_previous As DateTime, ByVal dt_param_tests_after As DateTime)
        ' DoEvents lets the wait cursor appear before the blocking data calls start.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim dsAsset As New DataSet
        Dim ds As New DataSet
        Dim dsTaskQueueStatus As New DataSet
        Dim row As DataRow

        ' generate the task uuid 
        Dim task_uuid As Guid = Guid.NewGuid

        ' now get the point information into a package
        Dim msg As String = ""
        Dim dtm_max_gmt_time As String = ""
        Dim dtm_min_gmt_time As String = ""
        Dim dtm As String = ""
        Dim agent_site_id As String = ""
        Dim Eam_uuid As String = ""
        Dim Eac_uuid As String = ""
        Dim asset_uuid As String = ""

        Try
            Dim strTmp1 = General.convertTestDateTimeStandardFormat(dt_param_tests_previous.ToString, 0)
            ' The range bounds are converted to UTC before formatting, matching the gmt field
            ' names in the message.
            dtm_min_gmt_time = General.convertTestDateTimeStandardFormat(dt_param_tests_previous.ToUniversalTime.ToString, 0)
            Dim strTmp2 = General.convertTestDateTimeStandardFormat(dt_param_tests_after.ToString, 0)
            dtm_max_gmt_time = General.convertTestDateTimeStandardFormat(dt_param_tests_after.ToUniversalTime.ToString, 0)

            ' get the assets located on this segment
            dsAsset = PdO.getAssetsOnSegmentList(UI.activeSelection.Segment.segment_site, UI.activeSelection.Segment.segment_uuid)
            ' gets all exciters or eacs depending on parent that are associated with this Segment
            If (dsAsset.Tables(0).Rows.Count > 0) Then
                ' Only the first asset on the segment is used, even when there are several.
                asset_uuid = dsAsset.Tables(0).Rows(0)("asset_uuid").ToString

                Dim dsTestTypes As DataSet = PdO.getBelmeMexTestTypesByAssetList(UI.activeSelection.Segment.segment_site, asset_uuid)

                ' get the section and section name in here
                Dim dt As DataTable = dsTestTypes.Tables("q_belmemex_test_type_by_asset_id")
                Dim records = dt.Rows.Cast(Of Object)()
                ' Takes the first row with test type 13 on the Stator section of the EMAX class.
                ' If there is none, it falls back to test type 19 on the Armature section.
                Dim rows As DataRow = records.Where(Function(column) CBool(column!test_type_id = "13" And column!belmemex_as_sect_name = "Stator" And column!belmemex_class_name = "EMAX")).FirstOrDefault
                If rows Is Nothing Then
                    Dim records2 = dt.Rows.Cast(Of Object)()
                    rows = records2.Where(Function(column) CBool(column!test_type_id = "19" And column!belmemex_as_sect_name = "Armature" And column!belmemex_class_name = "EMAX")).FirstOrDefault
                End If
                ' At least one of the two rows must exist. If neither does, rows is Nothing here
                ' and the outer Catch reports the exception in a message box.
                Dim section_id_i As Integer = Convert.ToInt32(rows!belmemex_as_sect_id.ToString)


                ' now get the Eam_uuid so we know which eac to create the message on
                dsAsset = New DataSet
                ' Only the first EAM row is used. At least one row is expected.
                dsAsset = PdO.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)
                ' get the eac to add the action to

                Eam_uuid = dsAsset.Tables(0).Rows(0)("eam_uuid").ToString


                Dim test_type_id As String = UI.activeSelection.historian.HistorianTestTypeID

                ' to obtain test history package, just need to send the top level information
                '  seg_uuid, eac_uuid, test_type, min and max gmt.
                dtm = DateTime.Now.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ss.000000000")


                ' get the eac uuid associated with this eam uuid
                dsAsset = New DataSet
                ' Only the first EAC row is used. At least one row is expected.
                dsAsset = PdO.getEAMOnEACList(Eam_uuid)
                ' get the eac to add the action to

                Eac_uuid = dsAsset.Tables(0).Rows(0)("eac_UUID").ToString
                'so the EAC UUID is placed into the oBj part of the message. Add that here
                UI.activeSelection.EAC.UUID = Eac_uuid

                ' now build the message for a test history event package
                msg &= """task_uuid"" : """ & task_uuid.ToString & """, "
                msg &= """asset_org_site"" : """ & UI.activeSelection.Segment.segment_site & """, "
                msg &= """asset_uuid"" : """ & asset_uuid & """, "
                ' The section id is sent as a quoted string, not a number.
                msg &= """section_id"" : """ & section_id_i & """, "
                msg &= """test_type_id"" : """ & test_type_id & """, "
                msg &= """do_not_get_additional_baseline"" : ""0"", "

                msg &= """min_gmt_time"" : """ & dtm_min_gmt_time & """, "
                msg &= """max_gmt_time"" : """ & dtm_max_gmt_time & """, "

                ' This entry has no trailing comma, so it must stay last. New fields go above it.
                msg &= """message"" : ""getTestHistoryEventPackage"" "
                UI.activeSelection.test.test_type_id = test_type_id

                ' now create the message
                Dim request_message As New bodInterface("getTestHistoryEventPackage", "9.0", "1.0",
                UI.activeSelection.Agent.agent_uuid, "", Eac_uuid, "", "", "", msg, False)

                ' now create a  task queue
                dsTaskQueueStatus = PdO.getEACTaskQueueTemplate
                ' now add this to the task queue for processing
                row = dsTaskQueueStatus.Tables(0).NewRow()
                row("task_uuid") = task_uuid.ToString
                row("eac_uuid") = Eac_uuid
                row("gmt_request_time") = dtm
                row("belmemex_as_sect_id") = section_id_i.ToString
                row("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                row("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                row("priority") = "1"
                row("completed") = "0"
                row("gmt_last_updated") = dtm
                row("last_upd_db_site") = UI.activeSelection.Segment.segment_site
                row("last_upd_db_id") = "1"
                row("rstat_type_code") = "1"
                row("lc_isPending") = "1"
                row("eam_action_type") = "11"
                ' The full request JSON travels inside the queue row's data_value.
                row("data_value") = request_message.getJsonString
                dsTaskQueueStatus.Tables(0).Rows.Add(row)

                ' The task row is stored before the syncTasks message is sent. The agent's sync
                ' can then pick up the new task.
                PdO.transferEACTaskQueue(dsTaskQueueStatus)

                ' and add it to the list
                Try
                    ' If taskList has not been created yet, Add fails and the Catch starts a new
                    ' list holding this task.
                    UI.activeSelection.Segment.taskList.Add(Guid.Parse(task_uuid.ToString))
                Catch ex As Exception
                    Dim lst As New List(Of Guid)
                    lst.Add(Guid.Parse(task_uuid.ToString))
                    UI.activeSelection.Segment.taskList = lst
                End Try

                Try
                    ' Same first-use handling for the on-demand list.
                    UI.activeSelection.Segment.taskListOnDemand.Add(Guid.Parse(task_uuid.ToString))
                Catch ex As Exception
                    Dim lst As New List(Of Guid)
                    lst.Add(Guid.Parse(task_uuid.ToString))
                    UI.activeSelection.Segment.taskListOnDemand = lst
                End Try

                ' now send out a sync status message to sync with latest actions
                Dim message2 As New bodInterface("syncTasks", "9.0", "1.0",
                UI.activeSelection.Agent.agent_uuid, "", Eac_uuid, "", "", "", """message"" : ""sync status""", False)
                AzureBus.SendMessage(message2.getJsonString)


                ' now update the status queue
                getTaskStateCreateBusMessage(task_uuid.ToString)

                ' The task id and the received flag are reset before the timers start. The
                ' completion check then looks only at this new task.
                UI.activeSelection.segment.currentTaskUUID = task_uuid
                UI.activeSelection.segment.receivedCurrentTask = False
                _finishedTask = False
                _timerCheckTaskCompleted = New Timer
                ' The AppSettings value must be a numeric millisecond interval. It is converted
                ' implicitly when assigned.
                _timerCheckTaskCompleted.Interval = ConfigurationManager.AppSettings("getTaskRetrieval")
                _timerCheckTaskCompleted.Start()

                _timerWaitingForTaskTimeout = New Timer
                _timerWaitingForTaskTimeout.Interval = ConfigurationManager.AppSettings("waitingForTaskTimeout")
                _timerWaitingForTaskTimeout.Start()

                formAwaiting = New formAwaitingTask(UI)
                ' ShowDialog blocks until formAwaiting closes. Both timers are therefore started
                ' beforehand, so their checks run while the dialog is up.
                formAwaiting.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub rcRunEAMPowerTest_Click(sender As Object, e As EventArgs)
        runEAMTest(13)
    End Sub
    Private Sub rcRunEAMRotorEvalTest_Click(sender As Object, e As EventArgs)
        runEAMTest(14)
    End Sub

    Private Sub rcRunEAMEccenTest_Click(sender As Object, e As EventArgs)
        runEAMTest(11)
    End Sub
    Private Sub rcRunEAMDemodTest_Click(sender As Object, e As EventArgs)
        runEAMTest(15)
    End Sub


End Class
End Namespace
