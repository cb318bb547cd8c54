' Builds the message form's menu strip and handles its clicks, turning menu choices into
' date-range, asset and schedule filter state before handing off to
' ChangeListMenuListViewSelection or showSchedules. The View date items share _lastDaysToShow and
' _nextDaysToShow. In those two fields 0 means no range, 29999 is the All Dates marker, and any
' other value is a day count taken from the clicked item's Tag. The schedule Status and Users
' items keep the audit-code list and the agent-key lists in step with their check marks.
' initToolStripMenu has to fill the strip before anything else runs, because it then hides and
' disables items by their index position. The form also stores itself in clsFormRef.MessageForm
' when activated and clears that reference on closing.
Imports belmemex.util
Imports Messaging.belmemex.util
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class FormNotes : Inherits BelmemexForm
    ''' <summary>
    ''' Calls AddSubjectListItems again with the class id, type id and menu name held in the
    ''' selected list item's Tag, then blanks the body text, combo box and agent label and hides the
    ''' NC labels. With no selection, SelectedItems(0) throws and the empty Catch ends the method
    ''' before anything is cleared.
    ''' </summary>
    Private Sub refreshMsgScreen()
        Try
            'take new values
            'calling a public procedure again, to reselect and reload screen
            'this is required for screen refresh, when a work order is created, updated
            Dim tag_object = MenuListView.SelectedItems(0).Tag

            ' tag_object is typed Object, so these three members are resolved late-bound at run
            ' time; a Tag without them throws into the empty Catch and skips the clearing below.
            AddSubjectListItems(tag_object.msg_class_id, tag_object.msg_type_id, tag_object.menu_name)
            tag_object = Nothing
            rtbMessage.Text = "" 'clear out message body text
            ComboBox1.Items.Clear()
            ComboBox1.Text = ""
            ComboBox1.Visible = False
            Label2.Visible = False
            lblNCData1.Visible = False
            lblNC1.Visible = False
            lblNCData2.Visible = False
            lblNC2.Visible = False
            lblAgent.Text = "" 'clear it out too
        Catch ex As Exception

        End Try
    End Sub
    Private Sub initToolStripMenu()
        Try
            ' Clearing first means a later call rebuilds the top-level menus rather than appending
            ' a second set.
            messageMenuStrip.Items.Clear()

            ' Menu captions go through Translate, but the handlers that branch on a choice read
            ' AccessibleDescription or Tag, so translated text never drives the logic.
            Dim FileMenu As New ToolStripMenuItem(Translate("File"))

            'File main menu
            Dim mcComposeMsg As New ToolStripMenuItem(Translate("Compose Message"))
            AddHandler mcComposeMsg.Click, AddressOf menu_composeMsg
            Dim mcCloseMsg As New ToolStripMenuItem(Translate("Close"))
            AddHandler mcCloseMsg.Click, AddressOf menu_closeMsg

            'File sub menus insertion--graphic only
            FileMenu.DropDownItems.Add(mcComposeMsg)
            FileMenu.DropDownItems.Add(New ToolStripSeparator())
            FileMenu.DropDownItems.Add(mcCloseMsg)

            'Edit main menu
            Dim EditMenu As New ToolStripMenuItem(Translate("Edit"))
            Dim mcRestoreMsg As New ToolStripMenuItem(Translate("Restore Message"))
            AddHandler mcRestoreMsg.Click, AddressOf menu_restoreMsg
            Dim mcDeleteMsg As New ToolStripMenuItem(Translate("Delete Message"))
            AddHandler mcDeleteMsg.Click, AddressOf menu_deleteMsg
            EditMenu.DropDownItems.Add(mcRestoreMsg)
            EditMenu.DropDownItems.Add(mcDeleteMsg)


            'View main menu
            Dim ViewMenu As New ToolStripMenuItem(Translate("View"))

            '' checkbox
            _showActiveAssetMsgTSM = New ToolStripMenuItem(Translate("Active Asset Only"))  'show messages only for selected asset 
            ' menu_showActiveAssetMsg sets this item's check itself from its current state, rather
            ' than relying on the click to flip it.
            AddHandler _showActiveAssetMsgTSM.Click, AddressOf menu_showActiveAssetMsg

            Dim LastSubMenu As New ToolStripMenuItem(Translate("Last"))
            'radio buttons
            initializeLastDaysMenuItem(_last1DaysTSM, Translate("1 Days"), 1)
            ' Each helper call stores the day count in Tag, which menuShowLastDaysMsg later copies
            ' into _lastDaysToShow; clicking 30 Days, for example, yields 30. The caption is
            ' translated here and translated again inside the helper.
            initializeLastDaysMenuItem(_last7DaysTSM, Translate("7 Days"), 7)
            initializeLastDaysMenuItem(_last30DaysTSM, Translate("30 Days"), 30)
            initializeLastDaysMenuItem(_last60DaysTSM, Translate("60 Days"), 60)
            initializeLastDaysMenuItem(_last120DaysTSM, Translate("120 Days"), 120)

            ''last menus
            LastSubMenu.DropDownItems.Add(_last1DaysTSM)
            LastSubMenu.DropDownItems.Add(_last7DaysTSM)
            LastSubMenu.DropDownItems.Add(_last30DaysTSM)
            LastSubMenu.DropDownItems.Add(_last60DaysTSM)
            LastSubMenu.DropDownItems.Add(_last120DaysTSM)

            ''next sub-menu
            _nextSubMenu.Text = Translate("Next")
            ' The Next items work like the Last items but feed _nextDaysToShow through
            ' menuShowNextDaysMsg, and they offer no 1 or 7 day choice.
            initializeNextDaysMenuItem(_next30DaysTSM, Translate("30 Days"), 30)
            initializeNextDaysMenuItem(_next60DaysTSM, Translate("60 Days"), 60)
            initializeNextDaysMenuItem(_next120DaysTSM, Translate("120 Days"), 120)
            _nextSubMenu.DropDownItems.Add(_next30DaysTSM)
            _nextSubMenu.DropDownItems.Add(_next60DaysTSM)
            _nextSubMenu.DropDownItems.Add(_next120DaysTSM)

            ''all messages
            _allMessagesTSM.Text = Translate("All Dates")
            AddHandler _allMessagesTSM.Click, AddressOf menu_ShowAllMessages

            ''status
            Dim StatusMenu As New ToolStripMenuItem(Translate("Status"))
            ' The audit type DataSet is fetched only while the field is Nothing, so later rebuilds
            ' reuse the cached rows.
            If _scheduleAuditTypesDS Is Nothing Then _scheduleAuditTypesDS = PdO.getScheduleAuditTypeList()
            ' Only rows with lc_isUsed true get an item. Each one starts checked and its code is
            ' added to _scheduleAuditFilterArrayList, so at first every used status passes the
            ' filter.
            For Each mrow As DataRow In _scheduleAuditTypesDS.Tables("ref_BelmeMex_schedule_audit_type").Rows
                If mrow.Item("lc_isUsed") = True Then
                    Dim mitem As New ToolStripMenuItem(Translate(mrow.Item("name")))
                    mitem.Tag = mrow.Item("sched_audit_type_code")
                    ' "Status" matches none of the named cases in menu_scheduleFilterUpdate, so
                    ' status clicks reach Case Else, which adds or removes the code held in Tag.
                    mitem.AccessibleDescription = "Status"
                    AddHandler mitem.Click, AddressOf menu_scheduleFilterUpdate
                    mitem.Checked = True
                    StatusMenu.DropDownItems.Add(mitem)
                    _scheduleAuditFilterArrayList.Add(mrow.Item("sched_audit_type_code"))
                End If

            Next

            ''by user
            Dim mcUserMenuItem As New ToolStripMenuItem(Translate("Users"))
            _viewAgentScheduleMyCreated.Text = Translate("Created by me")
            ' menu_scheduleFilterUpdate switches on this untranslated AccessibleDescription, so it
            ' must match that Case label exactly.
            _viewAgentScheduleMyCreated.AccessibleDescription = "Created by me"
            AddHandler _viewAgentScheduleMyCreated.Click, AddressOf menu_scheduleFilterUpdate

            _viewAgentScheduleMyAssigned.Text = Translate("Assigned to me")
            _viewAgentScheduleMyAssigned.AccessibleDescription = "Assigned to me"
            AddHandler _viewAgentScheduleMyAssigned.Click, AddressOf menu_scheduleFilterUpdate

            _viewAgentScheduleAllUsers.Text = Translate("All Users")
            _viewAgentScheduleAllUsers.AccessibleDescription = "All Users"
            ' All Users starts checked, which matches the two agent filter lists starting empty.
            _viewAgentScheduleAllUsers.Checked = True
            AddHandler _viewAgentScheduleAllUsers.Click, AddressOf menu_scheduleFilterUpdate

            mcUserMenuItem.DropDownItems.Add(_viewAgentScheduleMyCreated)
            mcUserMenuItem.DropDownItems.Add(_viewAgentScheduleMyAssigned)
            mcUserMenuItem.DropDownItems.Add(_viewAgentScheduleAllUsers)

            ''schedules
            Dim ScheduleMenuItem As New ToolStripMenuItem(Translate("Schedules"))
            ScheduleMenuItem.DropDownItems.Add(StatusMenu)
            ScheduleMenuItem.DropDownItems.Add(mcUserMenuItem)

            'View sub menus insertion--mostly graphic only
            ViewMenu.DropDownItems.Add(_showActiveAssetMsgTSM) ' - show messages only for selected asset 

            ' last by period of time
            ViewMenu.DropDownItems.Add(LastSubMenu)

            'next by period of time
            ViewMenu.DropDownItems.Add(_nextSubMenu)

            ' all messages
            ViewMenu.DropDownItems.Add(_allMessagesTSM)

            ' schedule view selected
            ViewMenu.DropDownItems.Add(ScheduleMenuItem)

            'Option main menu
            Dim ViewOptionMenu As New ToolStripMenuItem(Translate("Option"))
            ' Option is added but hidden; it still occupies index 3, so the position-based lookups
            ' below stay correct.
            ViewOptionMenu.Visible = False

            'Schedule main menu
            Dim mnuScheduleAssetRoot = New ToolStripMenuItem(Translate("Schedule"))

            ' Schedule items sit at index 0 Create, 1 Update and 2 Remove; the code below disables
            ' them by those positions.
            Dim mcCreateSchedule As New ToolStripMenuItem(Translate("Create"))
            AddHandler mcCreateSchedule.Click, AddressOf Me.CreateSchedule_Click

            Dim mcUpdateSchedule As New ToolStripMenuItem(Translate("Update"))
            AddHandler mcUpdateSchedule.Click, AddressOf Me.UpdateSchedule_Click

            Dim mcRemoveSchedule As New ToolStripMenuItem(Translate("Remove"))
            AddHandler mcRemoveSchedule.Click, AddressOf Me.RemoveSchedule_Click


            'Schedule sub menus insertion--work with Edit Asset
            mnuScheduleAssetRoot.DropDownItems.Add(mcCreateSchedule)
            mnuScheduleAssetRoot.DropDownItems.Add(mcUpdateSchedule)
            mnuScheduleAssetRoot.DropDownItems.Add(mcRemoveSchedule)


            'remote main menu
            _remoteSubMenu = New ToolStripMenuItem(Translate("Remote"))
            'remote connection sub menus
            _remoteConnectionSubMenu = New ToolStripMenuItem(Translate("Connection"))

            ' The Work component is looked up through UI only while the cached field is Nothing;
            ' if it stays Nothing, the Connection submenu stays empty.
            If _workOrderRef Is Nothing Then _workOrderRef = Me.UI.getcomponentRef("Work")
            'now add connections, then WO, WR, WC (create, remove or mapping)
            If _workOrderRef IsNot Nothing Then
                ' "getdsmapping" returns a DataSet. Each row of its connection table becomes one
                ' item, with the whole DataRow kept in Tag for mcConnection_Click.
                Dim wor As DataSet = _workOrderRef.methodInterface("getdsmapping", Nothing)

                If wor IsNot Nothing Then
                    For Each drRow As DataRow In wor.Tables("connection").Rows
                        Dim mcConnection As New ToolStripMenuItem(Translate(drRow("connection_user_tag_ident")))
                        mcConnection.Tag = drRow
                        AddHandler mcConnection.Click, AddressOf Me.mcConnection_Click
                        _remoteConnectionSubMenu.DropDownItems.Add(mcConnection)
                    Next
                End If
                ' The first connection starts checked; with no rows, nothing is checked.
                If _remoteConnectionSubMenu.DropDownItems.Count > 0 Then
                    Dim firstConnection As ToolStripMenuItem = _remoteConnectionSubMenu.DropDownItems(0)
                    firstConnection.Checked = True
                End If
            End If

            'remote display main menu
            _displayRemoteMenu = New ToolStripMenuItem(Translate("Display"))

            Dim mcWO As New ToolStripMenuItem(Translate("Work Orders"))
            ' Work Orders starts checked and Work Requests unchecked.
            mcWO.Checked = True
            AddHandler mcWO.Click, AddressOf Me.mcWO_Click
            Dim mcWR As New ToolStripMenuItem(Translate("Work Requests"))
            mcWR.Checked = False
            AddHandler mcWR.Click, AddressOf Me.mcWR_Click
            _displayRemoteMenu.DropDownItems.Add(mcWO)
            _displayRemoteMenu.DropDownItems.Add(mcWR)

            'remote main menu
            Dim mcCreateWork As New ToolStripMenuItem(Translate("Create"))
            AddHandler mcCreateWork.Click, AddressOf Me.mcCreateWork_Click
            Dim mcRemoveWork As New ToolStripMenuItem(Translate("Remove"))
            AddHandler mcRemoveWork.Click, AddressOf Me.mcRemoveWork_Click
            ' Mapping is added without a click handler, so clicking it does nothing.
            Dim mcMapping As New ToolStripMenuItem(Translate("Mapping"))
            _remoteSubMenu.DropDownItems.Add(_remoteConnectionSubMenu)
            _remoteSubMenu.DropDownItems.Add(_displayRemoteMenu)
            _remoteSubMenu.DropDownItems.Add(mcCreateWork)
            _remoteSubMenu.DropDownItems.Add(mcRemoveWork)
            _remoteSubMenu.DropDownItems.Add(mcMapping)
            ' This order fixes the indexes used below: 0 File, 1 Edit, 2 View, 3 Option, 4
            ' Schedule, 5 Remote.
            messageMenuStrip.Items.AddRange(New ToolStripItem() {FileMenu, EditMenu, ViewMenu, ViewOptionMenu, mnuScheduleAssetRoot, _remoteSubMenu})
            '**************************************************  

            'setting graphical only menu items
            Dim tmi As ToolStripMenuItem = messageMenuStrip.Items(1) 'edit
            ' Edit index 0 is Restore Message, which is hidden here; index 1 is Delete Message,
            ' which the next statement disables.
            tmi.DropDownItems(0).Visible = False

            'restore message should be disabled for now
            tmi.DropDownItems(1).Enabled = False

            'schedule menu should be invisible
            tmi = messageMenuStrip.Items(4) 'schedule
            ' The whole Schedule menu is hidden. Inside it, Update (1) is disabled and Remove (2)
            ' is disabled and hidden, while Create stays enabled.
            tmi.Visible = False

            'setting disabled or graphical only menu items (items with number for position beneath each menu)
            tmi.DropDownItems(1).Enabled = False

            tmi.DropDownItems(2).Enabled = False
            tmi.DropDownItems(2).Visible = False

            'Remote should be invisible
            messageMenuStrip.Items(5).Visible = False
        Catch ex As Exception
            ' A failure part-way through is shown to the user, and the strip keeps whatever items
            ' were added before the error.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only sets Text, Tag and the click handler on the object the field already holds, so that
    ''' field must be instantiated beforehand.
    ''' </summary>
    Private Sub initializeLastDaysMenuItem(ByRef menu_item As ToolStripMenuItem, ByVal display_txt As String, ByVal tag As Integer)
        menu_item.Text = Translate(display_txt)
        menu_item.Tag = tag
        AddHandler menu_item.Click, AddressOf menuShowLastDaysMsg
    End Sub
    ''' <summary>
    ''' Same pattern as the Last helper, but the click is routed to menuShowNextDaysMsg.
    ''' </summary>
    Private Sub initializeNextDaysMenuItem(ByRef menu_item As ToolStripMenuItem, ByVal display_txt As String, ByVal tag As Integer)
        menu_item.Text = Translate(display_txt)
        menu_item.Tag = tag
        AddHandler menu_item.Click, AddressOf menuShowNextDaysMsg
    End Sub

    ''' <summary>
    ''' Shared by the Status and Users items. It flips the sender's check by hand, updates the
    ''' matching filter list, and then enforces one rule: when neither Created by me nor Assigned to
    ''' me is checked, All Users is checked and both agent lists are emptied. For example, checking
    ''' Created by me unchecks All Users and stores "uuid|site"; clicking it again clears that list,
    ''' and the rule re-checks All Users. showSchedules runs afterwards.
    ''' </summary>
    Protected Sub menu_scheduleFilterUpdate(ByVal sender As Object, ByVal e As EventArgs)
        Try

            'checkboxes 
            sender.checked = Not sender.checked
            ' This branches on AccessibleDescription, not on the translated Text, so the case labels
            ' stay as untranslated strings.
            Select Case sender.AccessibleDescription.ToString

                Case "Created by me"
                    _viewAgentScheduleAllUsers.Checked = False
                    _scheduleCreatedAgentFilterArrayList.Clear()
                    If sender.checked = True Then
                        ' The agent key joins uuid and org site with "|". The list is cleared just
                        ' before, so it holds at most one key.
                        Dim str As String = UI.activeselection.agent.agent_uuid & "|" & UI.activeselection.agent.agent_org_site
                        _scheduleCreatedAgentFilterArrayList.Add(str)
                    End If

                Case "Assigned to me"
                    _viewAgentScheduleAllUsers.Checked = False
                    _scheduleAssignedAgentFilterArrayList.Clear()
                    If sender.checked = True Then
                        Dim str As String = UI.activeselection.agent.agent_uuid & "|" & UI.activeselection.agent.agent_org_site
                        _scheduleAssignedAgentFilterArrayList.Add(str)
                    End If

                ' Clicking All Users first toggles it off, but the rule after Select re-checks it
                ' because both personal filters are now off; it cannot be left unchecked this way.
                Case "All Users"
                    _viewAgentScheduleMyCreated.Checked = False
                    _viewAgentScheduleMyAssigned.Checked = False
                    _scheduleAssignedAgentFilterArrayList.Clear()
                    _scheduleCreatedAgentFilterArrayList.Clear()

                ' An empty description leaves the filters as they are, but the toggle above and
                ' showSchedules below still happen.
                Case ""
                    'do nothing
                Case Else
                    ' For status items, checking adds the code from Tag and unchecking removes
                    ' that code.
                    If sender.checked = True Then
                        _scheduleAuditFilterArrayList.Add(sender.tag)
                    Else
                        _scheduleAuditFilterArrayList.Remove(sender.tag)
                    End If
            End Select
            ' And evaluates both sides; it is harmless here because both are plain Boolean
            ' properties.
            If _viewAgentScheduleMyCreated.Checked = False And _viewAgentScheduleMyAssigned.Checked = False Then
                _viewAgentScheduleAllUsers.Checked = True
                _scheduleAssignedAgentFilterArrayList.Clear()
                _scheduleCreatedAgentFilterArrayList.Clear()
            End If
            showSchedules()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The File and Edit wrappers below catch any exception from the routine they call and show its
    ''' message in a box.
    ''' </summary>
    Protected Sub menu_composeMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try

            composeMsg()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    Protected Sub menu_deleteMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try
            DeleteMsg()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Protected Sub menu_restoreMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try
            restoreMsg()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Protected Sub menu_closeMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses its branch from this item's current check. If it was checked, it unchecks itself,
    ''' disables and unchecks All Dates, and checks 7 Days. Otherwise it checks itself, enables All
    ''' Dates, and clears the Last items, which also unchecks All Dates again. The 7 Days call then
    ''' flips 7 Days, so the first path ends with _lastDaysToShow 0 and the second with 7 Days
    ''' checked and _lastDaysToShow 7.
    ''' </summary>
    Protected Sub menu_showActiveAssetMsg(sender As Object, e As EventArgs)
        Try
            If _showActiveAssetMsgTSM.Checked Then
                _allMessagesTSM.Enabled = False
                _allMessagesTSM.Checked = False
                _last7DaysTSM.Checked = True
                _showActiveAssetMsgTSM.Checked = False
            Else
                _allMessagesTSM.Enabled = True
                _allMessagesTSM.Checked = True
                ClearLastDaystoShowMenus()
                _showActiveAssetMsgTSM.Checked = True
            End If

            menuShowLastDaysMsg(_last7DaysTSM, Nothing)

            ' A Nothing sender lets a caller apply the filter state without triggering
            ' ChangeListMenuListViewSelection.
            If sender IsNot Nothing Then ChangeListMenuListViewSelection()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like a radio group that can be turned off. It saves the old check, clears every Last
    ''' item and All Dates, then sets the opposite of the old check. Clicking an unchecked 30 Days
    ''' gives 30; clicking it again leaves nothing checked and 0. Tag is converted with CShort.
    ''' </summary>
    Protected Sub menuShowLastDaysMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim item = CType(sender, ToolStripMenuItem)
            Dim was_checked As Boolean = item.Checked
            ClearLastDaystoShowMenus()
            item.Checked = Not was_checked
            If item.Checked Then
                _lastDaysToShow = CShort(item.Tag)
            Else
                _lastDaysToShow = 0
            End If
            ' Only the All Dates marker is reset; a real Next count such as 60 is kept, so a Last
            ' and a Next range can be active together.
            If _nextDaysToShow = 29999 Then _nextDaysToShow = 0 ' clean up from clicking All Messages menu before this

            ' Both sender and e must be set. The call from menu_showActiveAssetMsg passes e as
            ' Nothing, which leaves the list call to that caller.
            If sender IsNot Nothing AndAlso e IsNot Nothing Then ChangeListMenuListViewSelection()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle for the Next items, setting _nextDaysToShow; the Last checks are left alone and
    ''' only the sender is tested before the list call.
    ''' </summary>
    Protected Sub menuShowNextDaysMsg(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim item = CType(sender, ToolStripMenuItem)
            Dim was_checked As Boolean = item.Checked
            ClearNextDaystoShowMenus()
            item.Checked = Not was_checked
            If item.Checked Then
                _nextDaysToShow = CShort(item.Tag)
            Else
                _nextDaysToShow = 0
            End If
            If _lastDaysToShow = 29999 Then _lastDaysToShow = 0 ' clean up from clicking All Messages menu before this
            If sender IsNot Nothing Then ChangeListMenuListViewSelection()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets both counts to the 29999 marker and clears every range check. It does not toggle, so
    ''' clicking All Dates again leaves it checked.
    ''' </summary>
    Protected Sub menu_ShowAllMessages(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ClearLastDaystoShowMenus()
            ClearNextDaystoShowMenus()
            _allMessagesTSM.Checked = True
            _lastDaysToShow = 29999 ' show all messages
            _nextDaysToShow = 29999
            If sender IsNot Nothing Then ChangeListMenuListViewSelection()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both clear helpers also uncheck All Dates, so choosing any range removes the All Dates mark.
    ''' </summary>
    Private Sub ClearLastDaystoShowMenus()
        _last1DaysTSM.Checked = False
        _last7DaysTSM.Checked = False
        _last30DaysTSM.Checked = False
        _last60DaysTSM.Checked = False
        _last120DaysTSM.Checked = False
        _allMessagesTSM.Checked = False
    End Sub
    Private Sub ClearNextDaystoShowMenus()
        _next30DaysTSM.Checked = False
        _next60DaysTSM.Checked = False
        _next120DaysTSM.Checked = False
        _allMessagesTSM.Checked = False
    End Sub
    ' destructor - this is closing event on this form!!!
    Private Sub FormNotes_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' DeleteDirectory runs, then FormOpen is set to False and the reference stored in
        ' FormNotes_Activated is dropped. Errors are ignored so the close still goes ahead.
        Try
            DeleteDirectory()
            FormOpen = False

            clsFormRef.MessageForm = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The asset, segment and site notifications act only while MenuListView has a selected item.
    ''' </summary>
    Public Sub AssetSelectionNotification()
        Try
            If MenuListView.SelectedItems.Count > 0 Then
                ChangeListMenuListViewSelection()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub SegmentSelectionNotification()
        Try
            ' Also requires the selected item's lowercased text to equal Translate("remote"). And
            ' evaluates both sides, so with no selection SelectedItems(0) throws and the empty
            ' Catch ends the call quietly.
            If MenuListView.SelectedItems.Count > 0 And MenuListView.SelectedItems(0).Text.ToLower = MultiLang.Translate("remote") Then
                ChangeListMenuListViewSelection()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub SiteSelectionNotification()
        Try
            If MenuListView.SelectedItems.Count > 0 Then
                ChangeListMenuListViewSelection()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormNotes_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Try
            ' Every activation stores this form in clsFormRef.MessageForm, pairing with the
            ' Nothing written during closing.
            clsFormRef.MessageForm = Me
        Catch ex As Exception

        End Try
    End Sub


End Class
