' Icons, tree status checks and context-menu actions for the site tree of controllers and the
' units attached to them. Icon files are resolved from an Icons folder beside the component
' assembly, with a default icon path as fallback. Most menu actions follow the same path: confirm
' with the user, change the database through References.Pdo, queue a JSON task for the owning
' controller with createEacTask, and send a bus message for that controller through
' sendBusTaskMessageProcedure. Because that procedure reads the currently selected node, it is
' called before initializeTree.
Imports System.IO
Imports AssetManager.UserInterface
Imports eacDefinitions
Imports belmemex.util
Imports BelmeMex.Models
Imports setupConfiguration

Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits BelmemexForm

    ''' <summary>
    ''' Returns True at the first sign that the tree is out of date, and False if every unit row
    ''' matches. For each controller of the site, each unit row linked to it is checked. A missing
    ''' tree node for the controller counts as a change, and so does a non-null eam_status that
    ''' differs from the node tag's eam_status. The inner Exit For leaves only the unit loop, so the
    ''' check at the end of the outer loop is needed to stop scanning the remaining controllers.
    ''' </summary>
    Private Function checkEACChangesRoutine() As Boolean
        Dim eac_node As New TreeNode
        Dim eac_ds As New DataSet
        Dim changes_found As Boolean = False
        Try
            eac_ds = References.Pdo.getEACList(_siteCode)
            For Each eac_dr As DataRow In eac_ds.Tables(0).Rows
                Dim eam_ds As New DataSet
                eam_ds = References.Pdo.getEAMOnEACList(, eac_dr("UUID").ToString)
                For Each eam_dr As DataRow In eam_ds.Tables("q_belmemex_eam_on_eac_list").Rows
                    If getTreeNode(_siteCode, eac_dr("UUID").ToString, "", eac_node) Then
                        ' Rows with a null status are skipped rather than treated as a change.
                        If Not eam_dr("eam_status") Is DBNull.Value Then
                            If Not Convert.ToInt32(eam_dr("eam_status")) = Convert.ToInt32(eac_node.Tag.eam_status) Then
                                changes_found = True
                                Exit For
                            End If
                        End If
                    Else
                        changes_found = True
                        Exit For
                    End If
                Next
                If changes_found Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' The exception is swallowed, so a failed query returns whatever changes_found held at
            ' that point, usually False.
            Dim msg As String = ex.Message
        End Try
        Return changes_found
    End Function

    ''' <summary>
    ''' The size is set before any image is added, so every icon in the list is shown at 16x16. The
    ''' status icons are keyed by the strings "0", "1" and "2", while the other icons use named
    ''' keys.
    ''' </summary>
    Private Sub setImageList()
        eacTV.ImageList = New ImageList
        eacTV.ImageList.ImageSize = New Size(16, 16)
        eacTV.ImageList.Images.Add("0", getImageFromPath("condition_normal.ico"))
        eacTV.ImageList.Images.Add("1", getImageFromPath("condition_warning.ico"))
        eacTV.ImageList.Images.Add("2", getImageFromPath("condition_severe.ico"))
        eacTV.ImageList.Images.Add("site_icon", getImageFromPath("base_site.ico"))
        eacTV.ImageList.Images.Add("eac_icon", getImageFromPath("Controller.ico"))
        eacTV.ImageList.Images.Add("segment_icon", getImageFromPath("pdmaeye_segment.ico"))
        eacTV.ImageList.Images.Add("segment_drive_icon", getImageFromPath("belmemex_segment_drive.ico"))
    End Sub

    ''' <summary>
    ''' For "base_site.ico" this gives the assembly location of "AssetManager" joined with
    ''' Icons\base_site.ico. If that file does not exist, the path returned by UI.returnDefaultIcon
    ''' is used instead.
    ''' </summary>
    Private Function getIconsFullPathLocation(file_name As String) As String
        Dim file_path As String = Path.Combine(UI.getComponentAssemblyLocation("AssetManager"), "Icons", file_name)
        If Not File.Exists(file_path) Then
            file_path = UI.returnDefaultIcon()
        End If
        Return file_path
    End Function

    ''' <summary>
    ''' Returns Nothing when the file cannot be loaded, so callers get no image rather than an
    ''' exception.
    ''' </summary>
    Private Function getImageFromPath(file_name As String) As System.Drawing.Image
        Dim the_image As System.Drawing.Image
        Try
            the_image = System.Drawing.Image.FromFile(getIconsFullPathLocation(file_name))
            Return the_image
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a status to an icon file. Normal uses the normal icon. Missing-on-local-system, SCM
    ''' mismatch, IP mismatch and no-SCM use the warning icon. Version mismatch and duplicate
    ''' serials or IP addresses use the observe icon. Any other value uses the controller icon. A
    ''' load failure returns Nothing.
    ''' </summary>
    Private Function getImageForSCMStatus(incoming_eam_status As eam_status) As System.Drawing.Image
        Dim the_image As System.Drawing.Image
        Try
            Select Case incoming_eam_status
                Case eam_status.normal
                    the_image = System.Drawing.Image.FromFile(getIconsFullPathLocation("condition_normal.ico"))
                Case eam_status.missing_on_local_system, eam_status.scm_mismatch, eam_status.ip_mismatch, eam_status.no_scm
                    the_image = System.Drawing.Image.FromFile(getIconsFullPathLocation("condition_warning.ico"))
                Case eam_status.eam_version_mismatch, eam_status.duplicate_serials, eam_status.duplicate_ip_address
                    the_image = System.Drawing.Image.FromFile(getIconsFullPathLocation("condition_observe.ico"))
                Case Else
                    the_image = System.Drawing.Image.FromFile(getIconsFullPathLocation("Controller.ico"))
            End Select

            Return the_image
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the days filter with 1 to 7, selects "1", defaults to incomplete tasks only, and hides
    ''' the filter group.
    ''' </summary>
    Private Sub buildEACTaskFilterSetup()
        eacTaskListDaysFilterCB.Items.Clear()
        eacTaskListDaysFilterCB.Items.Add("1")
        eacTaskListDaysFilterCB.Items.Add("2")
        eacTaskListDaysFilterCB.Items.Add("3")
        eacTaskListDaysFilterCB.Items.Add("4")
        eacTaskListDaysFilterCB.Items.Add("5")
        eacTaskListDaysFilterCB.Items.Add("6")
        eacTaskListDaysFilterCB.Items.Add("7")
        eacTaskListDaysFilterCB.SelectedIndex = 0
        taskFilterRBIncompleteOnly.Checked = True
        eacTaskFilterGB.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the add/edit form in mode 1 for the controller in the selected node's tag, which is
    ''' assigned to an eacEAMTag. The tree is rebuilt after the dialog closes, whatever the dialog
    ''' result.
    ''' </summary>
    Private Sub EditEACToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EditEACToolStripMenuItem.Click
        Dim eac_edit_form As New FormEACAddEdit(References)
        Dim eac_record As eacEAMTag
        eac_record = eacTV.SelectedNode.Tag
        eac_edit_form.formInitialize(1, References.Pdo, _siteCode, eac_record.UUID)
        eac_edit_form.ShowDialog()
        Call initializeTree()
    End Sub

    Private Sub AddEACToSiteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddEACToSiteToolStripMenuItem.Click
        Dim eac_edit_form As New FormEACAddEdit(References)
        ' Mode 0 adds a controller with an empty UUID. Here the site argument is the selected
        ' node's Tag.ToString, where the edit handler passes _siteCode.
        eac_edit_form.formInitialize(0, References.Pdo, eacTV.SelectedNode.Tag.ToString, "")
        eac_edit_form.ShowDialog()
        Call initializeTree()
    End Sub

    Private Sub sendBusTaskMessageProcedure()
        Dim eac_uuid As String = getSelectedNodeEACUUID()
        ' An empty UUID, such as when the site node is selected, means no bus message is sent.
        If Not eac_uuid = "" Then
            sendBusSyncTaskMessage(eac_uuid)
        End If
    End Sub

    ''' <summary>
    ''' The UUID depends on the selected node's level. Level 1 uses the node's own tag and level 2
    ''' uses its parent's tag. Level 0, deeper levels, no selection, or any exception while reading
    ''' the tag all give "".
    ''' </summary>
    Private Function getSelectedNodeEACUUID() As String
        Dim eac_uuid As String = ""
        Try
            If Not eacTV.SelectedNode Is Nothing Then
                Select Case eacTV.SelectedNode.Level
                    Case 0
                        ' base site node - no action
                    Case 1
                        eac_uuid = eacTV.SelectedNode.Tag.UUID
                    Case 2
                        eac_uuid = eacTV.SelectedNode.Parent.Tag.UUID
                End Select
            End If
        Catch ex As Exception
        End Try
        Return eac_uuid
    End Function

    ''' <summary>
    ''' The order matters here. Incomplete tasks for the unit are cancelled first, and the
    ''' controller UUID is read from the parent node. The unit's rows are then captured as XML
    ''' before removeEAMAndConfiguration, so the history entry keeps the removed record. Only after
    ''' that is the removal task queued for the controller.
    ''' </summary>
    Private Sub RemoveEAMToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveEAMToolStripMenuItem.Click
        Dim eam_seg_ds As New DataSet
        Dim eam_bod_xml As String = ""
        Dim segment_check As String = ""
        Dim eam_uuid As String = ""
        Dim user_tag_ident As String = ""
        Try
            eam_uuid = eacTV.SelectedNode.Tag.UUID
            user_tag_ident = eacTV.SelectedNode.Tag.user_tag_ident
            eam_seg_ds = References.Pdo.getEAMOnSegment(, eam_uuid)
            ' The segment query is used only to decide whether to add the linked-segments warning
            ' to the prompt.
            If eam_seg_ds.Tables(0).Rows.Count > 0 Then
                segment_check = Global.belmemex.util.MultiLang.TranslateFormat("There are segments linked with this PdMAEYE.{0}", Environment.NewLine)
            End If
            segment_check += Global.belmemex.util.MultiLang.Translate("Are you sure you want to remove this PdMAEYE (" + user_tag_ident + ") ?")
            If MessageBox.Show(segment_check, Global.belmemex.util.MultiLang.Translate("Remove PdMAEYE"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                clearAllEAMIncompleteTasks(eam_uuid)
                Dim eac_uuid As String = eacTV.SelectedNode.Parent.Tag.UUID
                eam_seg_ds = New DataSet
                eam_seg_ds = References.Pdo.getEAMOnEACList(eam_uuid)
                eam_bod_xml = eam_seg_ds.GetXml
                References.Pdo.removeEAMAndConfiguration(eam_uuid)
                addToEAMHistory(eam_uuid, eam_bod_xml, ipm_history_changes.eam_removed)
                ' With eam_uuid "abc", the argument text becomes "eam_uuid": "abc". It is queued
                ' below as task type "16".
                Dim removeEAMInterface As New bodInterface("processRemoveEAM", ("""eam_uuid"": """ & eam_uuid) + """")
                createEacTask(eac_uuid, removeEAMInterface.getJsonString, "16")
                sendBusTaskMessageProcedure()
                Call initializeTree()
            End If
        Catch ex As Exception
            ' Steps completed before a failure are not rolled back. For example, if removal
            ' throws, tasks already cancelled stay cancelled.
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while trying to remove this PdMAEYE - ") + ex.Message, Global.belmemex.util.MultiLang.Translate("Remove PdMAEYE Error"))
        End Try
    End Sub

    Private Sub createEACDBClearTask()
        Dim eac_record As eacEAMTag
        ' The tag is read outside the Try, so an empty selection throws out of this method instead
        ' of showing the error box.
        eac_record = eacTV.SelectedNode.Tag
        Try
            If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Are you sure you want to Clear the database on this PdMAEYE Controller?"), Global.belmemex.util.MultiLang.Translate("Clear Database"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim eac_uuid As String = eac_record.UUID
                Dim clearEACInterface As New bodInterface("processClearLocalDatabase", ("""eac_uuid"": """ & eac_uuid) + """")
                ' Queues processClearLocalDatabase for the selected controller as task type "14".
                createEacTask(eac_uuid, clearEACInterface.getJsonString, "14")
                sendBusTaskMessageProcedure()
                Call initializeTree()
            End If
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while trying to Clear the local Database - ") + ex.Message, Global.belmemex.util.MultiLang.Translate("Clear Database Error"))
        End Try
    End Sub

    Private Sub createEACRestartTask()
        Dim eac_record As eacEAMTag
        ' As in the clear task, the tag is read before the Try.
        eac_record = eacTV.SelectedNode.Tag
        Try
            If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Are you sure you want to Restart this BelmeMexEye Controller?"), Global.belmemex.util.MultiLang.Translate("Restart Controller"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim eac_uuid As String = eac_record.UUID
                Dim restartEACInterface As New bodInterface("processStartupSequence", ("""eac_uuid"": """ & eac_uuid) + """")
                ' Queues processStartupSequence as task type "15".
                createEacTask(eac_uuid, restartEACInterface.getJsonString, "15")
                sendBusTaskMessageProcedure()
                Call initializeTree()
            End If
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while trying to Restart this BelmeMexEye Controller - ") + ex.Message, Global.belmemex.util.MultiLang.Translate("Restart Controller Error"))
        End Try
    End Sub

    ''' <summary>
    ''' Each row returned for this unit's UUID with the "0" filter is marked with status "2",
    ''' completed "1" and this agent as the canceller. All rows are then written back in one edit
    ''' call. Exceptions are rethrown, so in the remove handler a failure here stops the removal
    ''' before any data is deleted.
    ''' </summary>
    Private Sub clearAllEAMIncompleteTasks(eam_uuid As String)
        Dim queue_ds As DataSet
        queue_ds = References.Pdo.getEACTaskQueueWithNoDataValue(, , eam_uuid, , "0")
        Try
            If queue_ds.Tables(0).Rows.Count > 0 Then
                For Each dr As DataRow In queue_ds.Tables(0).Rows
                    dr("status") = "2"
                    dr("completed") = "1"
                    dr("cancelled_agent_uuid") = _agentUUID
                Next
                References.Pdo.editEACTaskQueueNoDataValue(queue_ds)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets the first returned unit row's eam_status to "0". Only if editEAM succeeds does it
    ''' regenerate the unit's configuration on the parent controller and queue
    ''' processSyncEAMTableInfo with an empty task type. The resulting message is shown in every
    ''' branch once the user confirms.
    ''' </summary>
    Private Sub setEAMTONormalToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetEAMToNormalToolStripMenuItem.Click
        Dim ds As New DataSet
        Dim message_text As String = Global.belmemex.util.MultiLang.Translate("Are you sure you want to set this PdMAEYE to Normal ?")
        Try
            If MessageBox.Show(message_text, Global.belmemex.util.MultiLang.Translate("Update PdMAEYE Status"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                Dim eam_uuid As String = eacTV.SelectedNode.Tag.UUID
                ds = References.Pdo.getEAMList(eam_uuid)
                If Not ds.Tables(0).Rows.Count = 0 Then
                    ds.Tables(0).Rows(0)("eam_status") = "0"
                    If References.Pdo.editEAM(ds) Then
                        Dim eac_uuid As String = eacTV.SelectedNode.Parent.Tag.UUID
                        createEAMConfiguration(eac_uuid, eam_uuid)
                        message_text = Global.belmemex.util.MultiLang.Translate("PdMAEYE status updated successfully")
                        Dim processSyncEAMTableInfo As New bodInterface("processSyncEAMTableInfo", ("""eam_uuid"": """ & eam_uuid & """"))
                        createEacTask(eac_uuid, processSyncEAMTableInfo.getJsonString, "")
                        sendBusTaskMessageProcedure()
                    Else
                        message_text = Global.belmemex.util.MultiLang.Translate("PdMAEYE status FAILED to update")
                    End If
                Else
                    message_text = Global.belmemex.util.MultiLang.Translate("PdMAEYE could not be found on network")
                End If
                MessageBox.Show(message_text, Global.belmemex.util.MultiLang.Translate("EAM Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call initializeTree()
            End If
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while trying to update the PdMAEYE status - ") + ex.Message, Global.belmemex.util.MultiLang.Translate("EAM Status Error"))
            ' The tree is rebuilt even after an error, so it reflects whatever changes were
            ' already saved.
            Call initializeTree()
        End Try
    End Sub

End Class
End Namespace
