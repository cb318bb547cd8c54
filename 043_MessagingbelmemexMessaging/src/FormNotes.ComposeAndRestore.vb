' Handles schedule removal, the message context menu, subject-list sorting, blob-folder cleanup,
' composing a message and restoring one from the trash. Schedule removal filters a copy of a
' cached table in fpsSchedules.Tag down to the selected row, sends it to PdO.removeAsSchedule,
' then prunes the same schedule from the cached tables and redraws the grid. Composing opens
' FormCompose modally and afterwards copies blob items from TempNotesBlobDataSet into _blobTempDS.
' Restoring reads a message through PdO.getMsg, resets its status columns and writes it back with
' PdO.editMsg. checkRights runs before _createRight or _editRight is read, so each check sees
' current rights.
Imports belmemex.util

Partial Public Class FormNotes
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Removes the schedule on the active grid row: the server copy first, then the cached rows in
    ''' fpsSchedules.Tag, then the grid and detail labels.
    ''' </summary>
    Private Sub RemoveSchedule_Click(sender As Object, e As EventArgs)
        Try
            If fpsSchedules.ActiveSheet.ActiveRow Is Nothing Then Exit Sub
            ' A copy is needed because a DataTable can belong to only one DataSet, and adding the
            ' cached table to dsRemove would fail; the copy also keeps the deletions below away
            ' from the cache.
            Dim dt As DataTable = fpsSchedules.Tag.Tables("q_belmemex_as_schedule_summary_list").Copy()
            Dim dsRemove = New DataSet()
            Dim dr As DataRow
            dsRemove.Tables.Add(dt)
            Dim ds As DataSet = fpsSchedules.ActiveSheet.DataSource
            Dim toDelete() As DataRow

            ' Columns are found by name, so the cell reads below do not depend on the grid's
            ' column order.
            Dim i1 As Integer = ds.Tables("schedules").Columns.IndexOf("as_schedule_id")
            Dim i2 As Integer = ds.Tables("schedules").Columns.IndexOf("asset_UUID")
            Dim i3 As Integer = ds.Tables("schedules").Columns.IndexOf("asset_org_site")
            Dim i4 As Integer = ds.Tables("schedules").Columns.IndexOf("as_sched_config_id")

            Dim as_schedule_id As String = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRowIndex, i1).Text
            Dim asset_uuid As String = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRowIndex, i2).Text
            Dim asset_org_site As String = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRowIndex, i3).Text
            Dim as_sched_config_id As String = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRowIndex, i4).Text

            ' Walks backwards and marks every row whose id, UUID or site differs from the selected
            ' row as deleted. For example, with three summary rows of which one matches on all
            ' three keys, two are marked deleted and only the selected schedule stays live.
            For iX = dsRemove.Tables("q_belmemex_as_schedule_summary_list").Rows.Count - 1 To 0 Step -1
                dr = dsRemove.Tables("q_belmemex_as_schedule_summary_list").Rows(iX)
                If dr("as_schedule_id") <> as_schedule_id Or dr("asset_UUID").ToString <> asset_uuid Or dr("asset_org_site") <> asset_org_site Then
                    dsRemove.Tables("q_belmemex_as_schedule_summary_list").Rows(iX).Delete()
                End If
                dr = Nothing
            Next
            ' Renames the filtered table so the DataSet handed to removeAsSchedule carries the
            ' name "as_schedule".
            dsRemove.Tables("q_belmemex_as_schedule_summary_list").TableName = "as_schedule"

            PdO.removeAsSchedule(dsRemove)

            ' Rows.Remove drops the row outright rather than marking it deleted. Only the first
            ' row matching all three keys is taken out of the cached summary list.
            toDelete = fpsSchedules.Tag.tables("q_belmemex_as_schedule_summary_list").select("as_schedule_id='" & as_schedule_id & "' and asset_UUID='" & asset_uuid & "' and asset_org_site='" & asset_org_site & "'")
            If toDelete.Length > 0 Then
                fpsSchedules.Tag.tables("q_belmemex_as_schedule_summary_list").rows.remove(toDelete(0))
            End If

            ' The same three-key match removes the schedule from the cached name list, again only
            ' the first hit.
            toDelete = fpsSchedules.Tag.tables("q_belmemex_as_schedule_name_list").select("as_schedule_id='" & as_schedule_id & "' and asset_UUID='" & asset_uuid & "' and asset_org_site='" & asset_org_site & "'")
            If toDelete.Length > 0 Then
                fpsSchedules.Tag.tables("q_belmemex_as_schedule_name_list").rows.remove(toDelete(0))
            End If

            ' In the audit table the empty Then branch keeps non-matching rows. Every row matching
            ' id, UUID and site is marked deleted, walking backwards over the rows.
            For iRow As Integer = fpsSchedules.Tag.Tables("sp_last_as_sched_audits").Rows.Count - 1 To 0 Step -1
                Dim arow = fpsSchedules.Tag.Tables("sp_last_as_sched_audits").Rows(iRow)
                If arow("as_schedule_id") <> as_schedule_id Or arow("asset_UUID").ToString <> asset_uuid Or arow("asset_org_site") <> asset_org_site Then
                Else
                    fpsSchedules.Tag.Tables("sp_last_as_sched_audits").Rows(iRow).Delete()
                End If
                arow = Nothing
            Next

            ' AcceptChanges on the cached DataSet turns the audit rows marked deleted into real
            ' removals, so showSchedules no longer sees them.
            fpsSchedules.Tag.acceptchanges()

            showSchedules()
            ' When the last schedule is gone, the detail labels are hidden and emptied, and
            ' lblNCData2 is reset to 328 by 16.
            If fpsSchedules.ActiveSheet.Rows.Count = 0 Then
                Me.lblNCData2.Size = New Size(328, 16)
                Me.lblNC1.Visible = False
                Me.lblNC2.Visible = False
                Me.lblNCData1.Visible = False
                Me.lblNCData2.Visible = False
                Me.lblNCData1.Text = ""
                Me.lblNCData2.Text = ""
                lblAgent.Text = ""
            End If

        Catch ex As Exception
            ' Any failure during removal is reported with the exception text, and the rest of the
            ' steps are skipped.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ClearRightClickMenu()
        Me.ContextMenu1.MenuItems.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the context menu with exactly two translated items, Copy then Remove; clearing
    ''' first stops repeated calls from piling up duplicates.
    ''' </summary>
    Private Sub initContextMenu()
        Try
            ClearRightClickMenu()
            Dim copyContextMenuItem As New MenuItem(MultiLang.Translate("Copy"))
            Dim removeContextMenuItem As New MenuItem(MultiLang.Translate("Remove"))

            Me.ContextMenu1.MenuItems.Add(copyContextMenuItem)
            Me.ContextMenu1.MenuItems.Add(removeContextMenuItem)

        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Only columns 2 and 4 sort: column 2 uses the subject comparer and column 4 the date
    ''' comparer. Clicking the same column again flips the direction, and a new column starts
    ''' ascending and is remembered in _sortColumn.
    ''' </summary>
    Private Sub SubjectListView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles SubjectListView.ColumnClick
        Try

            If (e.Column = "2") Then
                If e.Column = _sortColumn Then

                    ' Reverse the current sort direction for this column.
                    If (SubjectListView.Sorting = SortOrder.Ascending) Then
                        SubjectListView.Sorting = SortOrder.Descending
                    Else
                        SubjectListView.Sorting = SortOrder.Ascending
                    End If
                Else

                    ' Set the column number that is to be sorted; default to ascending.
                    _sortColumn = e.Column
                    SubjectListView.Sorting = SortOrder.Ascending

                End If

                ' Perform the sort with these new sort options.
                SubjectListView.Sort()
                ' The comparer is built from the column and the direction just chosen. Setting
                ' ListViewItemSorter re-sorts the list in Windows Forms, so the visible order
                ' follows this comparer.
                SubjectListView.ListViewItemSorter = New clsMsgListViewSubjectComparer(e.Column, SubjectListView.Sorting)
            ElseIf (e.Column = "4") Then

                If e.Column = _sortColumn Then

                    ' Reverse the current sort direction for this column.
                    If (SubjectListView.Sorting = SortOrder.Ascending) Then
                        SubjectListView.Sorting = SortOrder.Descending
                    Else
                        SubjectListView.Sorting = SortOrder.Ascending
                    End If
                Else

                    ' Set the column number that is to be sorted; default to ascending.
                    _sortColumn = e.Column
                    SubjectListView.Sorting = SortOrder.Ascending

                End If

                ' Perform the sort with these new sort options.
                SubjectListView.Sort()
                SubjectListView.ListViewItemSorter = New clsMsgListViewDateComparer(e.Column, SubjectListView.Sorting)
            End If

        Catch ex As Exception
            ' A failed sort only refreshes the list, leaving the previous order in place.
            SubjectListView.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the blob working folder through FilesControl.ClearFolder. Any error, including an
    ''' unset _blobDirectoryInfo, is discarded.
    ''' </summary>
    Public Sub DeleteDirectory()


        Try
            FilesControl.ClearFolder(_blobDirectoryInfo.FullName, False)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Opens the compose dialog for the selected asset. Whether or not the message was saved, it
    ''' then merges the dialog's temporary blob items into _blobTempDS.
    ''' </summary>
    Private Sub composeMsg()
        checkRights()
        Dim xDateCreated As String

        If _createRight = False Then
            MessageBox.Show(MultiLang.Translate("Not authorized to compose messages for assets in this site."), MultiLang.Translate("Authorization Required"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Try

            ' Composing is allowed only when an asset node is selected; any other selection shows
            ' a prompt and resets the cursor.
            If (UI.activeSelection.nodeType = "asset") Then

                Dim ComposeMessageForm = New FormCompose(References)
                With ComposeMessageForm
                    .msgClassID = "1"
                    .asset_UUID = UI.activeselection.asset.asset_UUID
                    .asset_org_site = UI.activeselection.asset.asset_org_site
                    .asset_name = UI.activeselection.asset.name
                    .setUiRef(UI)
                    .setAssemblyLocation = AssemblyLocation
                    .setDirectory = _blobDirectoryInfo
                    .setpdoRef(PdO)
                    .forminitialize()
                    ' ShowDialog blocks until the compose form closes, so isSaved and
                    ' SaveDateCreated are final when read below.
                    ComposeMessageForm.ShowDialog()

                    If (.isSaved = True) Then
                        ' Only name, extension, gmt_created and image_data are carried over.
                        ' AcceptChanges then marks the copied rows as unchanged.
                        For Each TempItemRow As DataRow In TempNotesBlobDataSet.Tables("item").Rows
                            Dim drr As DataRow = _blobTempDS.Tables("item").NewRow()

                            drr.Item("name") = TempItemRow.Item("name")
                            drr.Item("extension") = TempItemRow.Item("extension")
                            drr.Item("gmt_created") = TempItemRow.Item("gmt_created")
                            drr.Item("image_data") = TempItemRow.Item("image_data")
                            _blobTempDS.Tables("item").Rows.Add(drr)

                        Next
                        _blobTempDS.AcceptChanges()
                        ' The save timestamp is kept before the form is disposed, because it is
                        ' used afterwards to reselect the new message.
                        xDateCreated = .SaveDateCreated
                        .Dispose()

                        If (MenuListView.SelectedItems.Count > 0) Then

                            ' The subject list is reloaded and the detail panes cleared only when
                            ' the open menu folder has class "1", the class given to the new
                            ' message.
                            If (MenuListView.SelectedItems(0).Tag.msg_class_id = "1") Then
                                Dim tag As Object = MenuListView.SelectedItems(0).Tag
                                AddSubjectListItems(tag.msg_class_id, tag.msg_type_id, tag.menu_name)
                                tag = Nothing

                                'reset message text
                                rtbMessage.Text = ""

                                'clear combobox
                                ComboBox1.Items.Clear()
                                ComboBox1.Text = ""

                                'hide combobox and label
                                ComboBox1.Visible = False
                                Label2.Visible = False

                                'hide agent
                                Me.lblNCData1.Visible = False
                                Me.lblNC1.Visible = False

                                'hide due date
                                lblNCData2.Visible = False
                                lblNC2.Visible = False

                                Try
                                    Dim LItems As ListView.ListViewItemCollection = SubjectListView.Items
                                    Dim i As Integer = 0
                                    If LItems.Count > 0 Then
                                        For Each objItem As ListViewItem In LItems
                                            ' The counter i tracks the position of the current
                                            ' item, so the first item whose gmt_created equals the
                                            ' saved timestamp is selected. For example, if the
                                            ' third item matches, i is 2 and Items(2) is selected.
                                            ' Errors while matching are ignored.
                                            If (xDateCreated = objItem.Tag.gmt_created) Then
                                                SubjectListView.Items(i).Selected = True
                                                Exit For
                                            End If
                                            i += 1
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            End If

                        End If

                    Else

                        ' On cancel, the same blob-item merge runs, the form is disposed and the
                        ' cursor reset before leaving.
                        For Each TempItemRow As DataRow In TempNotesBlobDataSet.Tables("item").Rows
                            Dim drr As DataRow = _blobTempDS.Tables("item").NewRow()
                            drr.Item("name") = TempItemRow.Item("name")
                            drr.Item("extension") = TempItemRow.Item("extension")
                            drr.Item("gmt_created") = TempItemRow.Item("gmt_created")
                            drr.Item("image_data") = TempItemRow.Item("image_data")
                            _blobTempDS.Tables("item").Rows.Add(drr)

                        Next
                        _blobTempDS.AcceptChanges()
                        ComposeMessageForm.Dispose()

                        Cursor.Current = Cursors.AppStarting
                        Exit Sub
                    End If
                End With

            Else
                MessageBox.Show(MultiLang.Translate("Please select an asset."), MultiLang.Translate("Compose Message"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cursor.Current = Cursors.AppStarting
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the selected message from the trash. This requires edit rights, the trash menu item
    ''' and a selected message, plus a Yes answer to the prompt.
    ''' </summary>
    Private Sub restoreMsg()
        checkRights()

        If _editRight = False Then
            MessageBox.Show(MultiLang.Translate("Not authorized to edit messages for assets in this site."), MultiLang.Translate("Authorization Required"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If MenuListView.SelectedItems.Count < 1 Then
            MessageBox.Show(MultiLang.Translate("Please select the trash can to restore from."), MultiLang.Translate("Restore Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' This parses as (ToolTipText = translated "Trash") = False, so the prompt appears
        ' whenever the selected menu item is not the trash.
        If MenuListView.SelectedItems(0).ToolTipText = MultiLang.Translate("Trash") = False Then
            MessageBox.Show(MultiLang.Translate("Please select the trash can to restore from."), MultiLang.Translate("Restore Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If SubjectListView.SelectedItems.Count < 1 Then
            MessageBox.Show(MultiLang.Translate("Please select a message to restore."), MultiLang.Translate("Restore Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim msgDS As New DataSet
            Try
                Dim response = MessageBox.Show(MultiLang.Translate("Are you sure you want to restore this message?"), MultiLang.Translate("Restore Message"), MessageBoxButtons.YesNo)

                If response = DialogResult.No Then
                    Exit Sub
                Else
                    ' Loads the full message DataSet by the selected item's msg_UUID; all tables
                    ' in it are then adjusted and sent back as one set.
                    msgDS = PdO.getMsg(SubjectListView.SelectedItems(0).Tag.msg_UUID.ToString)
                    '--  restore rstat_type_code and lc_ispending to 1 and 0
                    '--  msg_item.msg_item_id's are automatically set, so don't reset them to zero
                    For Each dt As DataTable In msgDS.Tables
                        '--  searching for rstat_type_code is an OK way to detect asset_label and asset_note
                        '--  because lc_ispending follows rstat_type_code.  if asset_label, then we don't held
                        '--   the lc_ispending column.
                        If dt.Columns.Contains("rstat_type_code") Then
                            For Each dr As DataRow In dt.Rows
                                ' Every row of every table holding rstat_type_code gets 1.
                                ' lc_ispending is set only where that column exists: 2 in
                                ' life-cycle mode, otherwise 0.
                                dr("rstat_type_code") = 1
                                If Not dt.Columns.Contains("lc_ispending") Then
                                    '--  asset_label has no lc_ispending column to set
                                ElseIf (UI.activeSelection.appMode = AppMode.lifeCycle) Then
                                    dr("lc_ispending") = 2          '--  2=history
                                Else
                                    dr("lc_ispending") = 0          '--  0=history or current
                                End If
                            Next
                        End If

                    Next
                    ' Writes the changed message back under the current site code, then reloads
                    ' the screen so the restored message leaves the trash view.
                    PdO.editMsg(msgDS, UI.activeSelection.site.site_code)
                    refreshMsgScreen()
                End If

            Catch ex As Exception
                ' Load or save failures are shown with a translated prefix before the exception
                ' text.
                MessageBox.Show(MultiLang.Translate("ERROR restoring message: ") & ex.Message, MultiLang.Translate("Restore Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

End Class
