' Handles the site manager form's menu and button actions: cancelling a queued controller task,
' removing other EAM records that share the selected node's serial, refreshing the tree and task
' grid, and switching auto refresh on or off. Duplicate removal runs a fixed order of steps. First
' it queues a controller removal task for each linked EAM, then deletes the EAM and its
' configuration and writes a history entry. Once every duplicate is processed, it clears SCMs left
' floating and rebuilds the tree. The nested tag classes hold the data carried in tree node tags.
Imports belmemex.util
Imports eacDefinitions

Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits Global.belmemex.util.BelmemexForm
    ''' <summary>
    ''' Takes the first queue row for the task, sets its status to "2" and stamps the current agent
    ''' as canceller, then saves it. Returns False when no row exists or any call throws; otherwise
    ''' returns the result of the edit call.
    ''' </summary>
    Private Function cancelTask(task_uuid As String) As Boolean
        Dim ds As New DataSet
        Dim returnValue As Boolean = False
        Try
            ds = References.Pdo.getEACTaskQueueWithNoDataValue(task_uuid)
            If ds.Tables(0).Rows.Count > 0 Then
                ds.Tables(0).Rows(0).Item("status") = "2"
                ds.Tables(0).Rows(0).Item("cancelled_agent_uuid") = _agentUUID
                returnValue = References.Pdo.editEACTaskQueueNoDataValue(ds)
            End If
        Catch ex As Exception
            returnValue = False
        End Try
        Return returnValue
    End Function

    Private Sub RemoveDuplicateEAMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveDuplicateEAMToolStripMenuItem.Click
        Dim ds As New DataSet
        Dim AUXdata As String = ""
        Dim eac_uuid As String = ""
        Dim eam_uuid As String = ""
        Dim eam_serial As String = ""
        Dim removalStarted As Boolean = False
        Try


            ' The tag is read late-bound, so a missing node or a tag without these members throws.
            ' The catch shows nothing, because removalStarted is still False at this point.
            eam_uuid = eacTV.SelectedNode.Tag.UUID
            eam_serial = eacTV.SelectedNode.Tag.serial

            ds = References.Pdo.getEAMList(, eam_serial)
            ' The filter is built by string concatenation. Example: three rows share the serial
            ' and one is the selected EAM, so dra holds 2 rows and the prompt reports 2.
            Dim dra As DataRow() = ds.Tables(0).Select("UUID<>'" & eam_uuid & "'")
            If dra.Length > 0 Then
                If MessageBox.Show(MultiLang.TranslateFormat("There are {0} other PdMAEYEs with serial number [{1}].{2}Are you sure you want to remove those PdMAEYEs?", dra.Length, eam_serial, Environment.NewLine), MultiLang.Translate("Remove Duplicate PdMAEYEs"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    ' The selected EAM's own row is dropped from the table so the loop below only
                    ' touches the other records.
                    dra = ds.Tables(0).Select("UUID='" & eam_uuid & "'")
                    If dra.Length > 0 Then ds.Tables(0).Rows.Remove(dra(0))
                    removalStarted = True
                    For Each eamRow As DataRow In ds.Tables(0).Rows
                        Dim eamDs As New DataSet
                        eam_uuid = eamRow.Item("UUID").ToString
                        eamDs = References.Pdo.getEAMOnEACList(eam_uuid)
                        AUXdata = ""
                        ' Only EAMs still linked to a controller get a removal task; AUXdata keeps
                        ' an XML snapshot of the link rows for the history entry.
                        If eamDs.Tables(0).Rows.Count > 0 Then
                            AUXdata = eamDs.GetXml
                            eac_uuid = eamDs.Tables(0).Rows(0).Item("eac_UUID").ToString

                            ' The body is a JSON fragment naming the EAM, sent as task type "16"
                            ' to the linked controller before the bus message announces it.
                            Dim bod As New bodInterface("processRemoveEAM", """eam_uuid"": """ & eam_uuid & """")
                            createEacTask(eac_uuid, bod.getJsonString, "16")
                            sendBusTaskMessageProcedure()
                        End If
                        ' Deletion runs whether or not a controller link was found; unlinked EAMs
                        ' get an empty AUXdata in history.
                        References.Pdo.removeEAMAndConfiguration(eam_uuid)
                        addToEAMHistory(eam_uuid, AUXdata, 6)
                        ' Keeps the form responsive while the loop makes one database round trip
                        ' per duplicate.
                        Application.DoEvents()
                    Next
                    ' Deleting EAMs can leave SCMs with no owner, so the cleanup runs after the
                    ' loop, followed by a tree rebuild.
                    removeFloatingSCMs()
                    initializeTree()
                End If
            Else
                MessageBox.Show(MultiLang.TranslateFormat("No duplicates exist for PdMAEYE [{0}]", eam_serial), MultiLang.Translate("Duplicate PdMAEYEs"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Once removal has begun, some records may already be gone, so cleanup and the rebuild
            ' still run before the error is shown. Failures before confirmation stay silent.
            If removalStarted Then
                removeFloatingSCMs()
                initializeTree()
                MessageBox.Show(MultiLang.TranslateFormat("An error occurred while removing duplicate PdMAEYEs.{0}{1}", Environment.NewLine, ex.Message), MultiLang.Translate("Remove Duplicate PdMAEYEs"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

    End Sub
    Private Sub removeFloatingSCMs()
        Dim ds As New DataSet
        Try
            ds = References.Pdo.getFloatingSCMs
            If ds.Tables(0).Rows.Count > 0 Then
                References.Pdo.removeSCM(ds)
            End If
        Catch ex As Exception
            ' Failures are only written to debug output and never shown to the user.
            Debug.WriteLine("Error removing floating SCMs - " & ex.Message)
        End Try
    End Sub
    Private Sub refreshTaskBtn_Click(sender As Object, e As EventArgs) Handles refreshTaskBtn.Click
        updateTaskListDataGridViewWithSelectedNode()
    End Sub

    Private Sub refreshEACTreeBtn_Click(sender As Object, e As EventArgs) Handles refreshEACTreeBtn.Click
        ' Skips the refresh while the flag is set, so two updates do not overlap.
        If _eamTimerRunningRoutine Then
            Return
        End If

        _eamTimerRunningRoutine = True
        ' Grid refresh is forced on for this manual update, then restored to the checkbox state.
        _enableGridRefresh = True
        updateDataGridWithSelectedNodeSequence()
        _enableGridRefresh = enableAutoRefreshCB.Checked
        _eamTimerRunningRoutine = False
    End Sub

    Private Sub enableAutoRefreshCB_CheckedChanged(sender As Object, e As EventArgs) Handles enableAutoRefreshCB.CheckedChanged
        ' The one checkbox drives both the grid refresh and the EAM timer routine flags.
        _enableGridRefresh = enableAutoRefreshCB.Checked
        _enableEAMTimerRoutine = enableAutoRefreshCB.Checked
    End Sub

    Private Sub RefreshToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem.Click
        initializeTree()
    End Sub
    Private Sub GoToSegmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GoToSegmentToolStripMenuItem.Click
        Try
            ' The tag is cast to eacEAMTag; any other tag type throws and the click does nothing.
            Dim eamTag As eacEAMTag = eacTV.SelectedNode.Tag
            Dim ai = AssetInterface.GetInstance
            ai.updateSegmentActiveSelections(_siteCode, eamTag.UUID.ToString)
            ai.SegmentChange(tree_form_type.none, "")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RestartControllerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestartControllerToolStripMenuItem.Click
        createEACRestartTask()
    End Sub

    Private Sub ClearLocalDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearLocalDatabaseToolStripMenuItem.Click
        createEACDBClearTask()
    End Sub

#Region "Class for tag objects"
    ''' <summary>
    ''' Data attached to EAM tree nodes; UUID and serial are what duplicate removal and segment
    ''' navigation read.
    ''' </summary>
    Public Class eacEAMTag
        Public UUID As String = ""
        Public user_tag_ident As String = ""
        Public serial As String = ""
        Public user_serial As String = ""
        Public conn_info As String = ""
        Public ip_filter As String = ""
        Public local_ip As String = ""
        Public ipMisMatch As Boolean = False
        Public multiMode As String = "1"
        Public eam_status As FormEACSiteManager.eam_status = FormEACSiteManager.eam_status.normal
        ''' <summary>
        ''' Each instance gets its own list, so scm_list is not Nothing on a new tag.
        ''' </summary>
        Public scm_list As New List(Of scmTag)
    End Class

    ''' <summary>
    ''' Data for an SCM listed under an EAM tag, including its slot and how many EAMs link to it.
    ''' </summary>
    Public Class scmTag
        Public scm_serial_number As String = ""
        Public scm_model_number As String = ""
        Public scm_model_name As String = ""
        Public scm_physical_type As String = ""
        Public slot As String = ""
        Public total_eams_linked As Integer = 0
    End Class

    Public Delegate Sub clearHangingTreeNodesDelegate()

    ''' <summary>
    ''' Status values for an EAM node; a new eacEAMTag starts at normal.
    ''' </summary>
    Enum eam_status
        normal
        missing_on_local_system
        scm_mismatch
        ip_mismatch
        no_scm
        eam_version_mismatch
        duplicate_serials
        duplicate_ip_address
        min_scm_not_met
        configuration_error
    End Enum

    Public Delegate Sub initializeTreeDelegate()
    Public Delegate Sub receiveBusMessageDelegate(bus_message As String, ByRef response_message As String)
    Public Delegate Sub updateDataGridWithSelectedNodeDelegate()
    Public Delegate Sub updateEACLastGMTCheckTimeNodeDelegate()
#End Region
End Class
End Namespace
