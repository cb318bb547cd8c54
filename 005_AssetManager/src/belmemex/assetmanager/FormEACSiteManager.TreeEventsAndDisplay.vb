' Handles the controller tree on the site manager form. Clicks, selection and right-clicks fill
' the detail text boxes, the last-seen alert, the grid and the context menus. Node level sets what
' a node means: 0 is a site whose Tag is a string, 1 is a controller, 2 is an EAM and 3 is a
' segment; the controller tag for a deeper node is found by walking up Parent. AfterSelect
' refreshes the text boxes before the grid, and the two refresh routines that timer threads may
' call marshal onto the UI thread with Invoke. Form-wide state such as _selectedEACNode,
' _runningTaskRoutine, _DGVDTSrc and the agent/site fields is shared with the rest of the partial
' class.
Option Explicit On
Option Infer On

Imports BelteDor.BelteDor
Imports BelteDor.Base
Imports ZenroLin.Convert
Imports ZenroLin
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits Global.belmemex.util.BelmemexForm


    ''' <summary>
    ''' Starts from the template dataset for the EAM and adds rows to the correction table: one row
    ''' for each pairing of an SCM row with a global correction row that has the same slot. For
    ''' example, one SCM in slot 2 with three global rows for slot 2 yields three correction rows.
    ''' Any exception returns Nothing, so callers must check for it.
    ''' </summary>
    Private Function buildSCMCorrectionInfo(eam_uuid As String) As DataSet
        Dim rtnDS As New DataSet
        Dim scmRows() As DataRow
        Try
            rtnDS = PdO.getSCMCorrectionsTemplate(eam_uuid)

            'iterate thru scm info and add correction info per scm_serial_number
            For Each scmRow As DataRow In rtnDS.Tables("q_belmemex_scm_info_on_eam").Rows
                ' The slot filter uses the raw slot text, while the copied slot value below is
                ' trimmed.
                scmRows = rtnDS.Tables("q_belmemex_ref_belmemex_scm_global_correction_info").Select("slot='" & scmRow("slot").ToString & "'")
                For Each corrRow In scmRows
                    Dim newCorrRow As DataRow = rtnDS.Tables("q_belmemex_scm_correction_info").NewRow
                    newCorrRow("scm_serial_number") = scmRow("scm_serial_number").ToString.Trim
                    newCorrRow("scm_physical_type") = scmRow("scm_physical_type").ToString.Trim
                    newCorrRow("slot") = scmRow("slot").ToString.Trim
                    newCorrRow("ts_nc_id") = corrRow("ts_nc_id").ToString.Trim
                    newCorrRow("data_value") = corrRow("data_value").ToString.Trim
                    rtnDS.Tables("q_belmemex_scm_correction_info").Rows.Add(newCorrRow)
                Next
            Next
        Catch ex As Exception
            rtnDS = Nothing
        End Try
        Return rtnDS
    End Function

    ''' <summary>
    ''' Queues one task row for a controller; data_value carries the caller's JSON text as-is.
    ''' Failures are reported to the user in a message box and are not rethrown.
    ''' </summary>
    Private Sub createEacTask(eac_uuid As String, data_value_json_format As String, Optional eam_action_type As String = "")
        Try
            Dim eacTaskQ As New DataSet
            Dim outboxTasks As New DataSet
            Dim nowGMT As Date = Now.ToUniversalTime
            Dim nowGMTString As String = General.convertTestDateTimeStandardFormat(nowGMT, 0)
            eacTaskQ = References.Pdo.getEACTaskQueue(, , , , , , , , , True, )
            ' Clearing the fetched rows and accepting changes leaves the new row as the only row
            ' in the table, in the Added state, when the create call runs.
            eacTaskQ.Tables(0).Rows.Clear()
            eacTaskQ.AcceptChanges()
            Dim newRow As DataRow = eacTaskQ.Tables(0).NewRow()
            newRow("eac_uuid") = eac_uuid
            newRow("gmt_request_time") = nowGMTString
            newRow("org_agent_site") = _agentOrgSite
            newRow("agent_uuid") = _agentUUID
            newRow("priority") = "10"
            newRow("completed") = "0"
            newRow("gmt_last_updated") = nowGMTString
            newRow("last_upd_db_site") = ""
            newRow("last_upd_db_id") = "1"
            newRow("rstat_type_code") = "1"
            newRow("lc_isPending") = "1"
            newRow("data_value") = data_value_json_format
            ' An empty action type leaves the eam_action_type column at its default instead of
            ' writing an empty string.
            If Not (eam_action_type = "") Then
                newRow("eam_action_type") = eam_action_type
            End If
            eacTaskQ.Tables(0).Rows.Add(newRow)
            References.Pdo.createEACTaskQueue(eacTaskQ, outboxTasks)
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("Controller TASK CREATION ERROR - {0}", ex.Message), MultiLang.Translate("Task Status"))
        End Try
    End Sub

    ''' <summary>
    ''' Writes one history row for an EAM, stamped with the current UTC time and this agent and
    ''' site. Errors go to the debug output only and are never shown to the user.
    ''' </summary>
    Private Sub addToEAMHistory(eam_uuid As String, data_value As String, action_type As Integer)
        Try
            Dim eamHistoryDS As New DataSet
            Dim nowGMT As Date = Now.ToUniversalTime
            Dim nowGMTString As String = General.convertTestDateTimeStandardFormat(nowGMT, 0)
            eamHistoryDS = PdO.getEAMHistoryTemplate()
            Dim eamHistoryRow As DataRow = eamHistoryDS.Tables(0).NewRow
            eamHistoryRow("eam_UUID") = eam_uuid
            eamHistoryRow("event_date") = nowGMTString
            eamHistoryRow("action_type") = action_type
            eamHistoryRow("data_value") = data_value
            eamHistoryRow("org_agent_site") = _agentOrgSite
            eamHistoryRow("agent_uuid") = _agentUUID
            eamHistoryRow("gmt_last_updated") = nowGMTString
            eamHistoryRow("last_upd_db_site") = _siteCode
            eamHistoryRow("last_upd_db_id") = "0"
            eamHistoryRow("rstat_type_code") = "1"
            eamHistoryRow("lc_IsPending") = "0"
            eamHistoryDS.Tables(0).Rows.Add(eamHistoryRow)
            If PdO.createEAMHistory(eamHistoryDS) Then
                Debug.WriteLine("couldn't add eam history")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "error adding to eam history")
        End Try

    End Sub

    ''' <summary>
    ''' Only reached from the EAM context menu, so the selected node's Tag is taken to be an
    ''' eacEAMTag. The dialog opens in mode 1 for that UUID. Only when it reports changes is a bus
    ''' message sent and then the tree rebuilt.
    ''' </summary>
    Private Sub EditEAMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditEAMToolStripMenuItem.Click
        Dim frm As New FormEAMAddEdit()
        Dim selEAMTag As eacEAMTag = eacTV.SelectedNode.Tag
        frm.formInitialize(1, References.Pdo, _agentOrgSite, _agentUUID, selEAMTag.UUID, "", "")
        frm.ShowDialog()

        If frm.CHANGES_MADE Then
            'schedule bus task
            sendBusTaskMessageProcedure()
            'reload tree
            initializeTree()
        End If

    End Sub
    ''' <summary>
    ''' A WinForms TreeView does not move the selection on a right-click. Selecting the node under
    ''' the pointer here makes MouseUp and the context menus act on the clicked node. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub eacTV__MouseClick(sender As Object, e As MouseEventArgs) Handles eacTV.MouseClick
        Try
            Dim node As TreeNode = eacTV.GetNodeAt(e.X, e.Y)
            If Not node Is Nothing Then
                eacTV.SelectedNode = node
            End If
        Catch ex As Exception : End Try

    End Sub


    ''' <summary>
    ''' Records the owning controller's tag for levels 1 to 3; a site node leaves _selectedEACNode
    ''' unchanged. On a right button release it shows the context menu for the selected level.
    ''' </summary>
    Private Sub eacTV__MouseUp(sender As Object, e As MouseEventArgs) Handles eacTV.MouseUp
        If Not eacTV.SelectedNode Is Nothing Then
            Select Case eacTV.SelectedNode.Level
                Case 0
                Case 1
                    _selectedEACNode = CType(eacTV.SelectedNode.Tag, eacEAMTag)
                Case 2
                    _selectedEACNode = CType(eacTV.SelectedNode.Parent.Tag, eacEAMTag)
                Case 3
                    _selectedEACNode = CType(eacTV.SelectedNode.Parent.Parent.Tag, eacEAMTag)
            End Select
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim selNode As TreeNode = eacTV.GetNodeAt(e.X, e.Y)
            ' A menu appears only when the pointer is over a node, so right-clicking empty space
            ' shows nothing.
            If Not selNode Is Nothing Then
                If Not eacTV.SelectedNode Is Nothing Then
                    Select Case eacTV.SelectedNode.Level
                        Case 0
                            treeSiteMenu.Show(CType(eacTV, System.Windows.Forms.Control), e.X, e.Y)
                        Case 1
                            treeEACMenu.Show(CType(eacTV, System.Windows.Forms.Control), e.X, e.Y)
                        Case 2
                            ' Tag is read late-bound here. The option to set the EAM back to
                            ' normal is enabled only for the scm_mismatch and configuration_error
                            ' statuses.
                            If eacTV.SelectedNode.Tag.eam_status = eam_status.scm_mismatch Or eacTV.SelectedNode.Tag.eam_status = eam_status.configuration_error Then
                                SetEAMToNormalToolStripMenuItem.Enabled = True
                            Else
                                SetEAMToNormalToolStripMenuItem.Enabled = False
                            End If
                            treeEAMMenu.Show(CType(eacTV, System.Windows.Forms.Control), e.X, e.Y)
                        Case 3
                            treeSegmentMenu.Show(CType(eacTV, System.Windows.Forms.Control), e.X, e.Y)
                    End Select
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Text boxes are refreshed before the grid, so the labels and visibility match the new node
    ''' while the grid loads.
    ''' </summary>
    Private Sub eacTV_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles eacTV.AfterSelect
        updateDisplayInfoWithSelectedNodeInfo()
        updateDataGridWithSelectedNodeSequence()

    End Sub
    ''' <summary>
    ''' Clears every text field and hides the level-specific controls first, so a change of level
    ''' never leaves values from the previous node. It then fills in data for the new level.
    ''' ipFilterTB is not among the cleared fields, so selecting a site keeps its last value. Errors
    ''' are ignored.
    ''' </summary>
    Private Sub updateDisplayInfoWithSelectedNodeInfo()
        Try
            Dim selatt As eacEAMTag
            nameTB.Text = ""
            guidTB.Text = ""
            gmtLastContactedTB.Text = ""
            selectionTypeTB.Text = ""
            dgvInfoLabel.Text = ""
            multiModeTB.Text = ""

            eacTaskFilterGB.Visible = False
            multiModeTB.Visible = False
            belmemexEyeModeLabel.Visible = False
            controllerSerialLabel.Visible = False
            controllerSerialTB.Visible = False
            If Not eacTV.SelectedNode Is Nothing Then
                If eacTV.SelectedNode.Level > 0 Then
                    selatt = CType(eacTV.SelectedNode.Tag, eacEAMTag)
                    nameTB.Text = selatt.user_tag_ident
                    guidTB.Text = selatt.UUID
                    ipFilterTB.Text = selatt.ip_filter
                    Select Case eacTV.SelectedNode.Level
                        Case 1 'eac
                            setEACTextBoxLastSeenGMT(selatt.UUID, 1)
                            selectionTypeTB.Text = "Controller"
                            dgvInfoLabel.Text = "Controller Task List"
                            eacTaskFilterGB.Visible = True
                            controllerSerialLabel.Visible = True
                            controllerSerialTB.Visible = True
                        Case 2 'eam 
                            ' For an EAM, selatt is switched to the parent controller's tag, so
                            ' the last-seen time shown is the controller's.
                            selatt = CType(eacTV.SelectedNode.Parent.Tag, eacEAMTag)
                            setEACTextBoxLastSeenGMT(selatt.UUID, 2)
                            selectionTypeTB.Text = "PdMAEYE"
                            ' A multiMode of "1" shows Single Mode; any other value shows Trio
                            ' Mode.
                            If (eacTV.SelectedNode.Tag.multiMode = "1") Then
                                multiModeTB.Text = "Single Mode"
                            Else
                                multiModeTB.Text = "Trio Mode"
                            End If
                            multiModeTB.Visible = True
                            belmemexEyeModeLabel.Visible = True
                        Case 3 'segment
                            selectionTypeTB.Text = "Segment"
                            dgvInfoLabel.Text = "Segment Info"
                            selectionTypeTB.Text = "Segment"
                    End Select
                Else
                    ' Site nodes carry their identifier as a plain string Tag, not an eacEAMTag.
                    selectionTypeTB.Text = "Site"
                    nameTB.Text = eacTV.SelectedNode.Text
                    guidTB.Text = CType(eacTV.SelectedNode.Tag, String)
                End If
            End If
            ' Pumps pending messages so the updated controls can paint before the grid refresh
            ' that follows.
            Application.DoEvents()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Safe to call from a non-UI thread: it re-enters itself through Invoke. It refreshes the
    ''' last-seen display only when a controller or EAM node is selected.
    ''' </summary>
    Private Sub updateEACLastGMTCheckTime()
        Try
            If InvokeRequired Then
                Dim d As New updateEACLastGMTCheckTimeNodeDelegate(AddressOf updateEACLastGMTCheckTime)
                Invoke(d)
            Else
                If Not eacTV.SelectedNode Is Nothing Then
                    If eacTV.SelectedNode.Level > 0 Then
                        Dim selAtt As eacEAMTag
                        If eacTV.SelectedNode.Level = 1 Then
                            'EAC was clicked.
                            selAtt = CType(eacTV.SelectedNode.Tag, eacEAMTag)
                            setEACTextBoxLastSeenGMT(selAtt.UUID, 1)
                        ElseIf eacTV.SelectedNode.Level = 2 Then
                            'EAM was clicked.
                            selAtt = CType(eacTV.SelectedNode.Parent.Tag, eacEAMTag)
                            setEACTextBoxLastSeenGMT(selAtt.UUID, 2)
                        End If
                    Else
                        'site node is selected.
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Takes the controller from the selected node, using the parent when node_level is 2, and
    ''' reads its agent record. The alert text depends on the elapsed time: up to 5 minutes shows
    ''' nothing; from 24 hours on shows a fixed message; otherwise hours and minutes are shown. For
    ''' example, 90 minutes gives TotalMinutes 90 and TotalHours 1.5, so the label reads 1 HRS 30
    ''' MINS.
    ''' </summary>
    Private Sub setEACTextBoxLastSeenGMT(eac_uuid As String, node_level As Integer)
        Dim validate As Boolean = True
        Dim results As New DataSet
        Try
            Dim nowGMT As Date = DateTime.Now.ToUniversalTime()
            Dim selAtt As eacEAMTag
            Dim eacGMTLastContactGMTString As String
            selAtt = CType(eacTV.SelectedNode.Tag, eacEAMTag)
            If node_level = 2 Then
                'EAM was clicked.
                selAtt = CType(eacTV.SelectedNode.Parent.Tag, eacEAMTag)
            End If

            results = References.Pdo.getEACAgent(selAtt.UUID)
            eacGMTLastContactGMTString = ""
            If results.Tables(0).Rows.Count > 0 Then
                If Not results.Tables(0).Rows(0).Item("gmt_last_seen") Is System.DBNull.Value Then
                    eacGMTLastContactGMTString = CType(results.Tables(0).Rows(0).Item("gmt_last_seen"), String)
                End If
            End If
            If eacGMTLastContactGMTString <> "" Then
                ' The parsed string is compared against UTC now, so the result is only correct
                ' when the stored value is also in UTC.
                Dim elapsedGMT As TimeSpan = nowGMT - DateTime.Parse(eacGMTLastContactGMTString)
                If elapsedGMT.TotalMinutes > 5.0 Then
                    If elapsedGMT.TotalHours >= 24 Then
                        gmtlastContactDiffAlertLabel.Text = MultiLang.Translate("**LAST SEEN 24+ HRS AGO**")
                    Else
                        gmtlastContactDiffAlertLabel.Text = MultiLang.TranslateFormat("**LAST SEEN {0} HRS {1} MINS AGO**", elapsedGMT.Hours, elapsedGMT.Minutes)
                    End If
                Else
                    gmtlastContactDiffAlertLabel.Text = ""
                End If
            Else
                gmtlastContactDiffAlertLabel.Text = MultiLang.Translate("**Controller has not connected to network**")
            End If
            Dim displayLastSeenText As String = eacGMTLastContactGMTString
            ' Keeps the first 19 characters before converting for display. An empty value makes
            ' Substring throw, and the empty Catch then leaves the text box with the blank set
            ' earlier and skips both refreshes.
            displayLastSeenText = displayLastSeenText.Substring(0, 19)
            displayLastSeenText = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(displayLastSeenText)
            gmtLastContactedTB.Text = displayLastSeenText
            gmtlastContactDiffAlertLabel.Refresh()
            gmtLastContactedTB.Refresh()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Marshals to the UI thread when needed. It skips the update while the EAM timer routine runs
    ''' with grid refresh turned off. Level 1 loads the task list, and levels 2 and 3 load the SCM
    ''' grid.
    ''' </summary>
    Private Sub updateDataGridWithSelectedNodeSequence()
        Try
            If InvokeRequired Then
                Dim d As New updateDataGridWithSelectedNodeDelegate(AddressOf updateDataGridWithSelectedNodeSequence)
                Invoke(d)
            Else
                Dim validate As Boolean = True
                If Me._eamTimerRunningRoutine = True And Me._enableGridRefresh = False Then
                    validate = False
                End If
                If validate Then
                    If Not eacTV.SelectedNode Is Nothing Then
                        If eacTV.SelectedNode.Level > 0 Then
                            Select Case eacTV.SelectedNode.Level
                                Case 1
                                    updateTaskListDataGridViewWithSelectedNode()
                                Case 2, 3
                                    updateSCMDataGridViewWithSelectedNode()
                            End Select

                            SCMDGV.Refresh()
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' _runningTaskRoutine blocks overlapping runs, since a second call while one is running
    ''' returns at once. Finally clears the flag even when loading fails.
    ''' </summary>
    Private Sub updateTaskListDataGridViewWithSelectedNode()
        If _runningTaskRoutine = False Then
            _runningTaskRoutine = True
            Try
                If Not eacTV.SelectedNode Is Nothing Then
                    If eacTV.SelectedNode.Level > 0 Then
                        If eacTV.SelectedNode.Level = 1 Then
                            'EAC was clicked.
                            Dim selTag As eacEAMTag = CType(eacTV.SelectedNode.Tag, eacEAMTag)
                            ' The combo holds days and is converted to hours, so 7 becomes 168.
                            ' With no item selected, CInt throws and the empty Catch skips the
                            ' reload.
                            Dim hoursFilter As Integer = CInt(eacTaskListDaysFilterCB.SelectedItem)
                            hoursFilter *= 24 ' =hours
                            ' Refills the shared _DGVDTSrc table, which is then bound to the grid.
                            ' The radio button limits it to incomplete tasks.
                            buildTasksDataTable(_DGVDTSrc, selTag.UUID, hoursFilter, taskFilterRBIncompleteOnly.Checked())
                            SCMDGV.RowsDefaultCellStyle.BackColor = Color.White
                            SCMDGV.AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
                            SCMDGV.DataSource = _DGVDTSrc
                            SCMDGV.Refresh()
                        Else
                            'not a eac node. get out.
                        End If
                    Else
                        'site selected. get out.
                    End If
                Else
                    'nothing selected. get out.
                End If
            Catch ex As Exception
            Finally
                _runningTaskRoutine = False
            End Try
        End If
    End Sub



End Class

End Namespace
