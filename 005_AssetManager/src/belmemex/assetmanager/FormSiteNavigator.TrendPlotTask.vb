' Queues a request to the active segment's controller for trend-plot data, then waits for the
' answer under a modal notice while two timers run. Case1TrendPlotPackage builds a JSON body,
' wraps it in bodInterface, stores it as one task-queue row and transfers it, records the task on
' the active segment, then asks the bus for the task's state. Before it shows the notice it resets
' currentTaskUUID, receivedCurrentTask and _finishedTask and starts the timers, so the tick
' handlers read fresh state. Whichever handler ends the wait first stops both timers and closes
' formAwaiting, which returns control to the caller.
Option Explicit On

Imports System.Configuration
Imports belmemex.util
Imports eacDefinitions

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits BelmemexForm

    ''' <summary>
    ''' Asks the segment's PdMAEYE controller for the trend-plot data (task "getMeventNumData") of the
    ''' asset on the segment and the Historian's test type, queued through the data layer's task queue
    ''' like the test-history package, then waits for the answer (receiveBusMessage shows the plot).
    ''' </summary>
    Public Sub Case1TrendPlotPackage()
        ' The Finally resets the cursor only after ShowDialog returns, because the modal notice
        ' blocks this method until the wait ends.
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim task_uuid As Guid = Guid.NewGuid
            Dim segment_site As String = UI.activeSelection.Segment.segment_site
            Dim segment_uuid As String = UI.activeSelection.Segment.segment_uuid
            Dim assets As DataSet = PdO.getAssetsOnSegmentList(segment_site, segment_uuid)
            ' Only the first asset of the list is used. An empty segment ends here, before
            ' anything is queued.
            If assets.Tables(0).Rows.Count = 0 Then
                InformUser.Info(MultiLang.Translate("There is no asset on this segment."), MultiLang.Translate("Trend Plot"))
                Exit Sub
            End If
            Dim asset_uuid As String = assets.Tables(0).Rows(0)("asset_uuid").ToString
            ' Both lookups take Rows(0), so a segment or EAM with no row throws, and the Catch
            ' only displays the error.
            Dim eam_uuid As String = PdO.getEAMOnSegment(segment_uuid).Tables(0).Rows(0)("eam_uuid").ToString
            Dim eac_uuid As String = PdO.getEAMOnEACList(eam_uuid).Tables(0).Rows(0)("eac_UUID").ToString
            UI.activeSelection.EAC.UUID = eac_uuid
            Dim test_type_id As String = UI.activeSelection.historian.HistorianTestTypeID
            ' This is the current UTC time with a fixed nine-zero fraction. For example, 14:05:09
            ' UTC gives "yyyy-MM-ddT14:05:09.000000000", where T is copied as a literal.
            Dim dtm As String = DateTime.Now.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ss.000000000")

            ' The text is a list of JSON key/value pairs without enclosing braces, and
            ' bodInterface receives it as its message body.
            Dim msg As String = ""
            msg &= """task_uuid"" : """ & task_uuid.ToString & """, "
            msg &= """asset_org_site"" : """ & segment_site & """, "
            msg &= """asset_uuid"" : """ & asset_uuid & """, "
            msg &= """eam_uuid"" : """ & eam_uuid & """, "
            msg &= """test_type_id"" : """ & test_type_id & """, "
            msg &= """message"" : ""getMeventNumData"" "
            Dim request_message As New bodInterface("getMeventNumData", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", msg, False)

            ' The template supplies the queue table's columns. The request and last-update times
            ' share the same value, dtm.
            Dim queue As DataSet = PdO.getEACTaskQueueTemplate
            Dim row As DataRow = queue.Tables(0).NewRow()
            row("task_uuid") = task_uuid.ToString
            row("eac_uuid") = eac_uuid
            row("gmt_request_time") = dtm
            row("belmemex_as_sect_id") = "1"
            row("org_agent_site") = UI.activeSelection.Agent.agent_org_site
            row("agent_uuid") = UI.activeSelection.Agent.agent_uuid
            row("priority") = "1"
            row("completed") = "0"
            row("gmt_last_updated") = dtm
            row("last_upd_db_site") = segment_site
            row("last_upd_db_id") = "1"
            row("rstat_type_code") = "1"
            row("lc_isPending") = "1"
            row("eam_action_type") = "11"
            row("data_value") = request_message.getJsonString
            queue.Tables(0).Rows.Add(row)
            ' The row is transferred before the task is recorded and its state is asked for, so
            ' the state request refers to a stored task.
            PdO.transferEACTaskQueue(queue)

            UI.activeSelection.Segment.taskList.Add(task_uuid)
            UI.activeSelection.Segment.taskListOnDemand.Add(task_uuid)
            ' The sync message goes out only when a bus connection exists. Without one, the state
            ' request and polling still run.
            If AzureBus IsNot Nothing Then
                Dim sync As New bodInterface("syncTasks", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""", False)
                AzureBus.SendMessage(sync.getJsonString)
            End If
            getTaskStateCreateBusMessage(task_uuid.ToString)

            ' These values are reset before the timers start, so a tick cannot read a previous
            ' task's received flag.
            UI.activeSelection.segment.currentTaskUUID = task_uuid
            UI.activeSelection.segment.receivedCurrentTask = False
            _finishedTask = False
            ' Each interval is read in milliseconds from AppSettings. A missing key gives 0, which
            ' the timer's Interval refuses, so the Catch ends the method after the task is already
            ' queued.
            _timerCheckTaskCompleted = New Timer With {.Interval = CInt(ConfigurationManager.AppSettings("getTaskRetrieval"))}
            _timerCheckTaskCompleted.Start()
            _timerWaitingForTaskTimeout = New Timer With {.Interval = CInt(ConfigurationManager.AppSettings("waitingForTaskTimeout"))}
            _timerWaitingForTaskTimeout.Start()
            formAwaiting = New formAwaitingTask(UI)
            ' Timer ticks still run on the UI thread during the modal loop. Closing formAwaiting
            ' from either handler makes this call return.
            formAwaiting.ShowDialog(Me)
        Catch ex As Exception
            Debug.DisplayError(ex, "Case1TrendPlotPackage")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' While a queued PdMAEYE task is awaited: asks the bus for the task's state again; once the
    ''' answer has come in (receiveBusMessage set receivedCurrentTask), stops both timers and closes
    ''' the waiting notice.
    ''' </summary>
    Private Sub _timerCheckTaskCompleted_Tick(sender As Object, e As EventArgs) Handles _timerCheckTaskCompleted.Tick
        Try
            ' The done-check comes first, so once the answer is in, no further state request is
            ' sent.
            If UI.activeSelection.segment.receivedCurrentTask OrElse _finishedTask Then
                _timerCheckTaskCompleted.Stop()
                If _timerWaitingForTaskTimeout IsNot Nothing Then _timerWaitingForTaskTimeout.Stop()
                If formAwaiting IsNot Nothing Then formAwaiting.Close()
            ElseIf UI.activeSelection.segment.currentTaskUUID IsNot Nothing Then
                getTaskStateCreateBusMessage(UI.activeSelection.segment.currentTaskUUID.ToString)
            End If
        Catch ex As Exception
            ' The error is shown but the timer keeps running, so a failed state request is tried
            ' again on the next tick.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>The task took too long: both timers stop, the waiting notice closes and the user is told.</summary>
    Private Sub _timerWaitingForTaskTimeout_Tick(sender As Object, e As EventArgs) Handles _timerWaitingForTaskTimeout.Tick
        ' The timer stops itself first, so the timeout fires only once.
        _timerWaitingForTaskTimeout.Stop()
        If _timerCheckTaskCompleted IsNot Nothing Then _timerCheckTaskCompleted.Stop()
        If formAwaiting IsNot Nothing Then formAwaiting.Close()
        Cursor.Current = Cursors.Default
        ' An answer that arrived just before the timeout suppresses the warning.
        If Not UI.activeSelection.segment.receivedCurrentTask Then
            InformUser.Warning(MultiLang.Translate("The PdMAEYE controller did not answer in time. Please try again later."), MultiLang.Translate("PdMAEYE"))
        End If
    End Sub

End Class
End Namespace
