' Handles the schedule grid side of the notes form. It paints the fpsSchedules Spread grid and its
' child sheets. It builds a right-click menu whose entries are enabled from the schedule rights
' flags, and it routes menu clicks to a scheduler component, an audit dialog or a work-order
' component. The scheduler component is fetched from UI.getcomponentRef("scheduler") into
' _scheduleRef the first time it is needed and is then reused. Selecting a schedule row loads its
' message content and makes the row's asset the active selection. The work-order actions read the
' checked entries of _remoteConnectionSubMenu and _displayRemoteMenu, so those menus carry the
' chosen connection and view from one click to the next.
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports System.IO

Partial Public Class FormNotes
    Inherits BelmemexForm
    ''' <summary>
    ''' Paints every top-level row in alternating colours and copies that colour onto the row header
    ''' and the matching child sheet, then highlights the active row in LightSteelBlue. An exception
    ''' stops the repaint wherever it happened, and no message is shown.
    ''' </summary>
    Private Sub drawFPSColors(Optional ByVal sched_id As String = "", Optional ByVal is_initial_load As Boolean = False)
        Try
            Dim found_fps_list As ArrayList = fpsSchedules.ActiveSheet.GetChildSheets()

            '' special cases for settings color of initial row values
            For Each drawing_rows As Row In fpsSchedules.ActiveSheet.Rows
                '' alternating row colors
                Dim row_color As Color
                ' Even indices get WhiteSmoke and odd ones get White, so rows 0 and 2 are
                ' WhiteSmoke and row 1 is White.
                If drawing_rows.Index Mod 2 = 0 Then
                    row_color = Color.WhiteSmoke
                Else
                    row_color = Color.White
                End If

                drawing_rows.BackColor = row_color
                fpsSchedules.ActiveSheet.RowHeader.Rows(drawing_rows.Index).BackColor = row_color
                ' A child sheet belongs to this row when its cell (0,0) text equals the row's
                ' first-column text.
                For looping_counter As Integer = 0 To found_fps_list.Count - 1
                    If found_fps_list(looping_counter).Cells(0, 0).Text = fpsSchedules.ActiveSheet.Cells(drawing_rows.Index, 0).Text Then
                        ' A matching child that has rows takes the parent's colour on its rows and
                        ' column header, and the search ends there. An empty matching child only
                        ' gets its header and corner coloured, and the search goes on to later
                        ' children.
                        If found_fps_list(looping_counter).rows.count > 0 Then
                            For Each nestedlooprows As Row In found_fps_list(looping_counter).rows

                                nestedlooprows.BackColor = row_color
                                ' Child row headers stay White whatever colour the parent row has.
                                found_fps_list(looping_counter).RowHeader.Rows(nestedlooprows.Index).BackColor = Color.White
                            Next
                            For j As Integer = 0 To found_fps_list(looping_counter).Columns.Count - 1
                                found_fps_list(looping_counter).ColumnHeader.Cells(0, j).BackColor = row_color
                            Next
                            found_fps_list(looping_counter).SheetCornerStyle.BackColor = Color.White
                            Exit For
                        Else
                            For j As Integer = 0 To found_fps_list(looping_counter).Columns.Count - 1
                                found_fps_list(looping_counter).ColumnHeader.Cells(0, j).BackColor = row_color
                            Next
                            found_fps_list(looping_counter).SheetCornerStyle.BackColor = row_color
                        End If
                    End If
                Next
            Next

            ' Row 0 is highlighted only on a top-level sheet (one with no Parent), and the active
            ' cell is reset to (0,0). Any other active row is highlighted without that check.
            If fpsSchedules.ActiveSheet.Rows.Count > 0 And fpsSchedules.ActiveSheet.ActiveRowIndex = 0 And fpsSchedules.ActiveSheet.Parent Is Nothing Then
                fpsSchedules.ActiveSheet.Rows(0).BackColor = Color.LightSteelBlue
                fpsSchedules.ActiveSheet.RowHeader.Rows(0).BackColor = Color.LightSteelBlue
                fpsSchedules.ActiveSheet.SetActiveCell(0, 0)
            ElseIf fpsSchedules.ActiveSheet.ActiveRowIndex <> 0 And fpsSchedules.ActiveSheet.Rows.Count > 0 Then
                fpsSchedules.ActiveSheet.Rows(fpsSchedules.ActiveSheet.ActiveRowIndex).BackColor = Color.LightSteelBlue
                fpsSchedules.ActiveSheet.RowHeader.Rows(fpsSchedules.ActiveSheet.ActiveRowIndex).BackColor = Color.LightSteelBlue
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the right-click menu for the schedule grid: Create Schedule is always added, and
    ''' Remove and Update are added only when the click lands on a row. The schedule dropdown in
    ''' messageMenuStrip is updated from the rights flags for every mouse button, not just the right
    ''' one.
    ''' </summary>
    Private Sub FPSSchedule_Event_MouseDown(sender As Object, e As MouseEventArgs)
        If (_scheduleRef Is Nothing) Then
            _scheduleRef = UI.getcomponentRef("scheduler")
        End If


        Try
            Dim index As Integer
            Dim cell_range As FarPoint.Win.Spread.Model.CellRange
            Dim qr_sheet As FpSpread = CType(sender, FpSpread)
            Dim foundsheetslist As ArrayList = sender.ActiveSheet.GetChildSheets
            ' GetCellFromPixel, called with sheet and view 0,0, maps the click point to a cell.
            ' Its Row is -1 when the point is not over a data row, such as on a header or in blank
            ' space.
            cell_range = sender.GetCellFromPixel(0, 0, e.X, e.Y)
            index = cell_range.Row
            If index = -1 Then
                For looper As Integer = 0 To foundsheetslist.Count - 1
                    cell_range = qr_sheet.GetCellFromPixel(0, 0, e.X, e.Y)
                    index = cell_range.Row
                Next
            End If

            ' Items(2) is used as the schedule menu: DropDownItems(1) follows the update right and
            ' DropDownItems(2) follows the manage right. These positions depend on the order of
            ' the menu's entries.
            Dim scheduleToolstrip As ToolStripMenuItem = CType(messageMenuStrip.Items(2), ToolStripMenuItem)
            scheduleToolstrip.DropDownItems(1).Enabled = _updateScheduleRight
            scheduleToolstrip.DropDownItems(2).Enabled = _manageScheduleRight
            If e.Button = Windows.Forms.MouseButtons.Right Then
                '' remove the preview rightclick menu
                ClearRightClickMenu()

                '' check appropriate user rights
                checkRights()

                '' write context menu for the right click event
                Dim menuItem_Create As New MenuItem("&" + MultiLang.Translate("Create Schedule"))
                AddHandler menuItem_Create.Click, AddressOf CreateSchedule_Click
                ContextMenu1.MenuItems.Add(menuItem_Create)
                ' Uses the value _manageScheduleRight has after checkRights() has run just above.
                menuItem_Create.Enabled = _manageScheduleRight
                ' Remove and Update need a target row, so they are added only when the click hit
                ' one. The "-" entry is a separator between them.
                If Not index = -1 Then
                    Dim menuItem_Remove As New MenuItem("&" + MultiLang.Translate("Remove Schedule"))
                    AddHandler menuItem_Remove.Click, AddressOf RemoveSchedule_Click
                    ContextMenu1.MenuItems.Add(menuItem_Remove)
                    ContextMenu1.MenuItems.Add("-")
                    Dim menuItem_Update As New MenuItem("&" + MultiLang.Translate("Update"))
                    AddHandler menuItem_Update.Click, AddressOf UpdateSchedule_Click
                    ContextMenu1.MenuItems.Add(menuItem_Update)
                    menuItem_Update.Enabled = _updateScheduleRight
                    menuItem_Remove.Enabled = _manageScheduleRight
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Finds column positions by name in the bound dataset's audits table and reads the selected
    ''' row's message, schedule and asset identifiers. The message pane is either cleared or loaded
    ''' with that message.
    ''' </summary>
    Private Sub FPSSchedules_SelectionChanged(active_sheet As SheetView, row_index As Integer)
        Dim assetMenu = UI.getComponentRef("AssetManager")
        Dim activeDS As DataSet = CType(active_sheet.DataSource, DataSet)
        Dim msg_UUID_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("msg_UUID")
        Dim schedule_UUID_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("as_schedule_id")
        Dim asset_org_site_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("asset_org_site")
        Dim asset_uuid_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("asset_UUID")
        Dim msg_UUID As String = active_sheet.Cells(row_index, msg_UUID_column_index).Text
        Dim schedule_UUID As String = active_sheet.Cells(row_index, schedule_UUID_column_index).Text
        Dim asset_org_site As String = active_sheet.Cells(row_index, asset_org_site_column_index).Text
        Dim asset_uuid As String = active_sheet.Cells(row_index, asset_uuid_column_index).Text
        ' A message id that is Nothing and an empty one both lead to refreshMsgScreen, so rows
        ' without a message clear the message view.
        If msg_UUID Is Nothing Then
            refreshMsgScreen()
        Else
            If msg_UUID = "" Then
                refreshMsgScreen()
            Else
                Try
                    Cursor.Current = Cursors.WaitCursor
                    ' Items(1) is the message menu. Its first two entries are enabled while a
                    ' message is loaded and disabled again in the Catch if loading fails.
                    Dim msgmenustrip As ToolStripMenuItem = CType(messageMenuStrip.Items(1), ToolStripMenuItem)
                    msgmenustrip.DropDownItems(0).Enabled = True
                    msgmenustrip.DropDownItems(1).Enabled = True

                    Dim MessageContent As New DataSet
                    MessageContent = FillNotesContent(msg_UUID, schedule_UUID)
                    buildMessageBlobDataComboBox(MessageContent, "")
                    ' Runs only after the content has loaded: the row's asset becomes the active
                    ' selection, and other modules are notified through AssetUpdateOthers.
                    General.setAssetActiveSelection(UI, PdO, asset_org_site, asset_uuid)
                    MessagingInterface.GetInstance().AssetUpdateOthers()

                Catch ex As Exception
                    CType(messageMenuStrip.Items(1), ToolStripMenuItem).DropDownItems(0).Enabled = False
                    CType(messageMenuStrip.Items(1), ToolStripMenuItem).DropDownItems(1).Enabled = False
                    refreshMsgScreen()
                End Try
                ' Runs after both success and failure, because the Catch does not leave the
                ' method.
                Cursor.Current = Cursors.AppStarting
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unchecks every connection, checks the clicked one, and passes its connection_id from the
    ''' item's Tag to the work-order component before reloading work orders. The checked entry is
    ''' what mcCreateWork_Click reads later.
    ''' </summary>
    Private Sub mcConnection_Click(sender As Object, e As EventArgs)
        Try
            For Each toolworkitems As ToolStripMenuItem In _remoteConnectionSubMenu.DropDownItems
                toolworkitems.Checked = False
            Next
            sender.checked = True
            _workOrderRef.methodInterface("updateconnectionstring", sender.tag.item("connection_id"))


            showWorkOrders()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' mcWO_Click and mcWR_Click each leave the clicked entry as the only checked view.
    ''' mcCreateWork_Click uses that entry to choose between work orders and work requests.
    ''' </summary>
    Private Sub mcWO_Click(sender As Object, e As EventArgs)
        For Each toolworkitems As ToolStripMenuItem In _displayRemoteMenu.DropDownItems
            toolworkitems.Checked = False
        Next
        sender.checked = True
        showWorkOrders()
    End Sub
    Private Sub mcWR_Click(sender As Object, e As EventArgs)
        For Each toolworkitems As ToolStripMenuItem In _displayRemoteMenu.DropDownItems
            toolworkitems.Checked = False
        Next

        sender.checked = True
        showWorkRequests()
    End Sub
    ''' <summary>
    ''' Opens FormAudit as a modal dialog for the active schedule row and fills it with the row's
    ''' asset and schedule ids. Schedules are reloaded unless the dialog returns Cancel.
    ''' </summary>
    Private Sub UpdateSchedule_Click(sender As Object, e As EventArgs)
        Try
            Dim AppDir As String
            Dim objDir As DirectoryInfo
            If fpsSchedules.ActiveSheet.ActiveRow Is Nothing Then
                Exit Sub
            End If
            ' A Temp folder under AssemblyLocation is created if it is missing and is given to the
            ' dialog as setDirectory.
            AppDir = Path.Combine(AssemblyLocation, "Temp")
            objDir = New DirectoryInfo(AppDir)
            If objDir.Exists = False Then
                objDir.Create()
            End If

            Dim form As New FormAudit
            Dim activeDS As DataSet = CType(fpsSchedules.ActiveSheet.DataSource, DataSet)
            Dim scheduleid_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("as_schedule_id")
            Dim asset_uuid_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("asset_UUID")
            Dim asset_org_site_column_index As Integer = activeDS.Tables("audits").Columns.IndexOf("asset_org_site")
            form.asset_UUID = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, asset_uuid_column_index).Text
            form.asset_org_site = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, asset_org_site_column_index).Text
            ' The asset name comes from the UI's current selection, not from the grid row. It
            ' matches the row after FPSSchedules_SelectionChanged has set that selection.
            form.asset_name = UI.activeselection.asset.name
            form.setMsgInfo = False

            form.msgClassID = "1"


            Dim statusDataset As DataSet = CType(fpsSchedules.Tag, DataSet)
            ' The dataset in fpsSchedules.Tag has a sp_last_as_sched_audits table, which is
            ' searched for the row's schedule id. Exactly one match sets currentStatus from its
            ' audit type code; zero or several matches give -1.
            Dim find_point_scheds As DataRow() = fpsSchedules.Tag.Tables("sp_last_as_sched_audits").Select("as_schedule_id=" + "'" + fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, scheduleid_column_index).Text + "'")
            If find_point_scheds.Length = 1 Then
                form.currentStatus = CInt(find_point_scheds(0).Item("as_sched_audit_type_code"))
            Else
                form.currentStatus = -1
            End If
            form.scheduleID = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, scheduleid_column_index).Text
            form.setUiRef(UI)
            form.setAssemblyLocation = AssemblyLocation
            form.setDirectory = objDir
            form.setpdoRef(PdO)
            form.forminitialize()
            Dim result As DialogResult = form.ShowDialog()
            ' The result was already captured, so disposing the form before checking it is fine.
            form.Dispose()
            If result = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                showSchedules()
            End If

        Catch ex As Exception
            ' Unlike the other handlers here, this one shows the error text to the user.
            MessageBox.Show(ex.Message, MultiLang.Translate("Update"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub CreateSchedule_Click(sender As Object, e As EventArgs)
        Try
            If _scheduleRef Is Nothing Then
                _scheduleRef = UI.getcomponentRef("scheduler")
            End If
            ' Passes the grid, an empty string and this form to the scheduler's showcreateschedule
            ' command.
            Dim params As Object() = {fpsSchedules, "", Me}
            _scheduleRef.methodinterface("showcreateschedule", params)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a copy of the Tag configuration dataset trimmed to the active row's
    ''' as_sched_config_id and gives it to the scheduler as the copied config item. DataSet.Copy
    ''' duplicates both structure and data, so the grid's own Tag dataset is not changed.
    ''' </summary>
    Private Sub CopySchedule_Click(sender As Object, e As EventArgs)
        Try
            If _scheduleRef Is Nothing Then
                _scheduleRef = UI.getcomponentRef("scheduler")
            End If
            Dim schedule_config_item_column_index As Integer = fpsSchedules.ActiveSheet.DataSource.Tables("schedules").Columns.IndexOf("as_sched_config_id")
            Dim scheduleconfigid As String = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRowIndex, schedule_config_item_column_index).Text
            Dim scheduleconfigname As String = ""

            Dim modified_config_dataset As DataSet = fpsSchedules.Tag.Copy
            Dim rowstodelete As DataRow()
            Dim params As Object()
            '' remove the other tables below
            rowstodelete = modified_config_dataset.Tables("q_belmemex_as_schedule_summary_list").Select("sched_config_item_id" + "<>" + "'" + scheduleconfigid + "'")
            For i As Integer = 0 To rowstodelete.Length - 1
                modified_config_dataset.Tables("q_belmemex_as_schedule_summary_list").Rows.Remove(rowstodelete(i))
            Next

            rowstodelete = modified_config_dataset.Tables("q_belmemex_as_sched_config_item_list").Select("as_sched_config_item_id" + "<>" + "'" + scheduleconfigid + "'")
            For i As Integer = 0 To rowstodelete.Length - 1
                modified_config_dataset.Tables("q_belmemex_as_sched_config_item_list").Rows.Remove(rowstodelete(i))
            Next
            rowstodelete = modified_config_dataset.Tables("q_belmemex_as_sched_config_list").Select("as_sched_config_id" + "<>" + "'" + scheduleconfigid + "'")
            For i As Integer = 0 To rowstodelete.Length - 1
                modified_config_dataset.Tables("q_belmemex_as_sched_config_list").Rows.Remove(rowstodelete(i))
            Next
            rowstodelete = modified_config_dataset.Tables("q_belmemex_as_on_as_sched_config").Select("sched_config_id" + "<>" + "'" + scheduleconfigid + "'")
            For i As Integer = 0 To rowstodelete.Length - 1
                modified_config_dataset.Tables("q_belmemex_as_on_as_sched_config").Rows.Remove(rowstodelete(i))
            Next
            ' Commits the current state, so the remaining rows are marked Unchanged before the
            ' dataset is handed over.
            modified_config_dataset.AcceptChanges()
            params = {modified_config_dataset}
            _scheduleRef.methodinterface("setcopiedconfigitem", params)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Takes the token and id from the checked connection; if several are checked, the last one
    ''' wins. With none checked, an empty token and id 0 are passed. The create dialog opened is the
    ''' one matching the first checked view.
    ''' </summary>
    Private Sub mcCreateWork_Click(sender As Object, e As EventArgs)
        Dim activeconnectionstring As String = ""
        Dim activeconnectionID As Integer
        For Each toolworkitems As ToolStripMenuItem In _remoteConnectionSubMenu.DropDownItems
            If toolworkitems.Checked Then
                activeconnectionstring = toolworkitems.Tag.item("connection_token")
                activeconnectionID = toolworkitems.Tag.item("connection_id")
            End If
        Next
        Dim params As Object() = {Me, activeconnectionstring, activeconnectionID}
        For Each toolworkitems As ToolStripMenuItem In _displayRemoteMenu.DropDownItems

            If toolworkitems.Checked Then
                ' The view is recognised by comparing translated captions, so it matches only when
                ' the menu captions were built with the same translations.
                If toolworkitems.Text = MultiLang.Translate("Work Orders") Then
                    _workOrderRef.methodInterface("showcreatewo", params)
                End If
                If toolworkitems.Text = MultiLang.Translate("Work Requests") Then
                    _workOrderRef.methodInterface("showcreatewr", params)
                End If
                Exit For
            End If
        Next
    End Sub
    Private Sub mcRemoveWork_Click(sender As Object, e As EventArgs)
        ' When no schedule row is active, the handler returns before showing any message.
        If fpsSchedules.ActiveSheet.ActiveRow Is Nothing Then
            Exit Sub
        End If
        MessageBox.Show(MultiLang.Translate("Remote removal not yet implemented"), MultiLang.Translate("Development in Progress"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

End Class
