' Handles the form's context-menu actions for unlinking a controller from its site, deleting a
' controller with its linked records, and cancelling a queued task chosen in the task grid. Unlink
' and delete end the same way. Each builds a "processUnlinkEACFromSite" message carrying the
' controller UUID, queues it through createEacTask, sends the bus task messages and rebuilds the
' tree. Delete first runs deleteEACTableEntries, which clears the database records in a fixed
' order. A right-click on the task grid opens the menu whose item starts a cancellation.
Imports AssetManager.belmemex.assetmanager

Imports ZenroLin
Imports BelmemexTypes
Imports belmemex
Imports belmemex.util
Imports Util
Imports BelteDor
Imports eacDefinitions
Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits BelmemexForm

    Private Sub RemoveEACToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveEACToolStripMenuItem.Click
        ' The selected node's Tag must be an eacEAMTag. This line runs before the Try, so a
        ' missing selection raises an error that this handler does not catch.
        Dim selNodeTag As eacEAMTag = eacTV.SelectedNode.Tag
        Dim eacOnSegmentDS As New DataSet
        Dim eacOnSiteDS As New DataSet
        Try
            eacOnSegmentDS = PdO.getEACEAMOnSegmentList(selNodeTag.UUID)
            ' Any row with a non-empty segment_uuid blocks the unlink. Exit Try leaves the handler
            ' before the confirmation prompt, so no site rows or tasks are touched.
            If eacOnSegmentDS.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In eacOnSegmentDS.Tables(0).Rows
                    If String.IsNullOrEmpty(row("segment_uuid").ToString) = False Then
                        MessageBox.Show(MultiLang.TranslateFormat("There are segments linked with this PdMAEYE.{0}Please remove those links before proceeding.", Environment.NewLine), MultiLang.Translate("PdMAEYEs linked to segment"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Try
                    End If
                Next
            End If

            eacOnSiteDS = PdO.getEACOnSiteList(selNodeTag.UUID)
            If MessageBox.Show(MultiLang.Translate("Are you sure you want to unlink this Controller?"), MultiLang.Translate("Unlink Controller"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                ' Site rows are removed only after the user confirms. The unlink task is still
                ' queued when the controller has no eac_on_site rows.
                If eacOnSiteDS.Tables(0).Rows.Count > 0 Then
                    eacOnSiteDS = pdo.removeEACOnSite(eacOnSiteDS)
                End If

                ' The payload is a bare JSON fragment, so a UUID of abc gives "eac_uuid": "abc".
                Dim bodMessage As New bodInterface("processUnlinkEACFromSite", String.Concat("""eac_uuid"": """, selNodeTag.UUID, """"))
                createEacTask(selNodeTag.UUID, bodMessage.getJsonString)
                sendBusTaskMessageProcedure()
                initializeTree()
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to Unlink the Controller - ") + ex.Message, MultiLang.Translate("Controller Error"))
        End Try
    End Sub

    Private Sub DeleteEACToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteEACToolStripMenuItem.Click
        Dim selNodeTag As eacEAMTag
        Dim eacDS As New DataSet
        Try
            selNodeTag = eacTV.SelectedNode.Tag
            If MessageBox.Show(MultiLang.TranslateFormat("Are you sure you want to Delete this Controller?{0}All linked PdMAEYEs will be removed as well", Environment.NewLine), MultiLang.Translate("Delete Controller"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                ' The table entries are deleted before the task is queued. If a deletion step
                ' throws, the Catch shows the error and no unlink task is sent.
                deleteEACTableEntries(selNodeTag.UUID)
                Dim bodMessage As New bodInterface("processUnlinkEACFromSite", "" & """eac_uuid"": """ & selNodeTag.UUID & """")
                createEacTask(selNodeTag.UUID, bodMessage.getJsonString)
                sendBusTaskMessageProcedure()
                initializeTree()
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to delete the Controller - ") + ex.Message, MultiLang.Translate("Controller Error"))
        End Try

    End Sub

    ''' <summary>
    ''' Removes EAMs and their configuration, then the eam_on_eac links, the controller's agent info
    ''' and the eac_on_site rows. It then cancels the open tasks and finally marks the controller
    ''' row with rstat_type_code "3". Each step is a separate call, so a failure partway leaves the
    ''' earlier removals in place and passes the error to the caller.
    ''' </summary>
    Private Sub deleteEACTableEntries(eac_uuid As String)
        Dim eacDS As New DataSet
        Dim ds As DataSet
        Try
            eacDS = References.Pdo.getEAMAndSCMOnEACList(eac_uuid)
            Dim eamOnEacDR As DataRow

            For Each eamOnEacDR In eacDS.Tables("q_belmemex_eam").Rows
                References.Pdo.removeEAMAndConfiguration(eamOnEacDR("uuid").ToString)
            Next

            ' Single quotes are doubled so the UUID stays inside the SQL string literal; for
            ' example, a'b becomes 'a''b'.
            References.Pdo.removeFromDBTable("eam_on_eac", "eac_uuid='" & Replace(eac_uuid, "'", "''") & "'")

            ds = References.Pdo.getEACAgent(eac_uuid)
            If ds.Tables(0).Rows.Count > 0 Then
                Dim agentUUID As String = ds.Tables(0).Rows(0)("agent_uuid").ToString
                ds = New DataSet
                ' The agent UUID comes from the first agent row only. Agent info is removed only
                ' when that lookup returns rows.
                ds = References.Pdo.getAgentInfoList(, agentUUID)
                If ds.Tables(0).Rows.Count > 0 Then
                    References.Pdo.removeAgentInfo(ds)
                End If
            End If
            References.Pdo.removeFromDBTable("eac_on_site", "eac_uuid='" & Replace(eac_uuid, "'", "''") & "'")

            ' Each returned task row is marked completed with status "2" and stamped with this
            ' form's _agentUUID as the cancelling agent. All rows are then saved in a single edit
            ' call.
            Dim taskQueueDS As DataSet = References.Pdo.getEACTaskQueueWithNoDataValue("", eac_uuid, "", "", "0")

            If taskQueueDS.Tables(0).Rows.Count > 0 Then

                For Each rw As DataRow In taskQueueDS.Tables(0).Rows
                    ' Lets the form keep processing window messages while the rows are updated.
                    System.Windows.Forms.Application.DoEvents()
                    rw("completed") = "1"
                    rw("status") = "2"
                    rw("cancelled_agent_uuid") = _agentUUID

                Next
                References.Pdo.editEACTaskQueueNoDataValue(taskQueueDS)
            End If


            eacDS = References.Pdo.getEACList("", eac_uuid)
            If eacDS.Tables(0).Rows.Count > 0 Then
                eacDS.Tables(0).Rows(0)("rstat_type_code") = "3"
                References.Pdo.editEAC(eacDS)
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Shows the task menu only for a right-click while a level-1 tree node is selected and the
    ''' grid has both data and a selected row.
    ''' </summary>
    Private Sub SCMDGV_CellContentClick(sender As Object, e As MouseEventArgs) Handles SCMDGV.MouseUp
        If e.Button = MouseButtons.Right Then
            If Me.eacTV.SelectedNode IsNot Nothing Then
                If eacTV.SelectedNode.Level = 1 Then
                    If _DGVDTSrc.Rows.Count > 0 And SCMDGV.SelectedRows.Count > 0 Then
                        taskDGVMenu.Show(SCMDGV, e.X, e.Y)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Try
            ' Cell 0 is read as the task number and cell 6 as the status text. The status is
            ' compared literally against "Completed", so any other text allows the cancellation.
            Dim taskNumber As String = CStr(SCMDGV.SelectedRows(0).Cells(0).Value)
            Dim status As String = CStr(SCMDGV.SelectedRows(0).Cells(6).Value)
            If status = "Completed" Then
                MessageBox.Show(MultiLang.Translate("This task is already completed and cannot be cancelled"), MultiLang.Translate("Cannot Cancel"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If MessageBox.Show(MultiLang.TranslateFormat("Are you sure you want to cancel task[{0}] ?", taskNumber), MultiLang.Translate("Cancel Task?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Dim msg As String = MultiLang.Translate("Task set to be cancelled")
                    ' cancelTask reports success as a Boolean, which only changes the message
                    ' shown. The grid is refreshed in both cases.
                    If Not cancelTask(taskNumber) Then
                        msg = MultiLang.Translate("Task failed to set to be cancelled")
                    End If
                    MessageBox.Show(msg, MultiLang.Translate("Task Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    updateDataGridWithSelectedNodeSequence()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to cancel the task - ") + ex.Message, MultiLang.Translate("Task Status"))
        End Try

    End Sub
End Class
End Namespace
