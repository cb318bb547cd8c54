' Lets the user pick a folder in the menu list, then either refreshes the message list or replaces
' it with a spreadsheet of schedules, work requests or work orders. The click handler hides
' context strip items 4 and 5 and then re-enables only those that fit the chosen entry; for the
' scheduler entry it calls showSchedules before recording _lastMenuClick. Each show method builds
' the same argument array (past days, future days, site code, three filter lists) and asks a
' lazily cached component for a ready-made FpSpread. The method disposes the old fpsSchedules,
' stores the new control in its place, docks it in PanelNoteList and re-applies the remembered
' sort. showSchedules also carries the active schedule row across the rebuild.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Messaging.itemVariables

Imports belmemex
Imports System.Windows.Forms
Imports Util


Partial Public Class FormNotes
    Inherits Global.belmemex.util.BelmemexForm

#Region "Notes"

#Region "Menu Click Events"
    ''' <summary>
    ''' Sets a wait cursor while handling the click and restores the AppStarting cursor at the end.
    ''' Any exception inside the Try ends the work silently before the final cursor line runs.
    ''' </summary>
    Private Sub MenuListView_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuListView.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        checkRights()

        Try
            ' Items 4 and 5 are hidden first so that each branch below shows only the items it
            ' needs.
            messageMenuStrip.Items(5).Visible = False
            messageMenuStrip.Items(4).Visible = False
            ' Only counts 0 and 1 are handled, so a multiple selection does nothing beyond the
            ' hiding above.
            Select Case MenuListView.SelectedItems.Count
                Case 0
                    System.Windows.Forms.Cursor.Current = Cursors.AppStarting
                    Exit Sub
                Case 1
                    If isSchedulerSelected() Then

                        ' With no active asset, the toggle decides what happens. If the
                        ' active-asset-only toggle is off, schedules can still be listed by site,
                        ' so item 4 is shown. If it is on, the user is told to pick an asset and
                        ' the handler stops.
                        If MyBase.UI.activeselection.asset.asset_UUID Is Nothing Then
                            If Not _showActiveAssetMsgTSM.Checked Then
                                messageMenuStrip.Items(4).Visible = True
                            Else
                                messageMenuStrip.Items(4).Visible = False
                                InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!")
                                Exit Sub
                            End If
                        End If

                        ' Enables the third entry under item 2. Shows item 4 with its second and
                        ' third entries gated by the update and manage schedule rights flags.
                        Dim mnuItem As System.Windows.Forms.ToolStripMenuItem = messageMenuStrip.Items(2)
                        mnuItem.DropDownItems(2).Enabled = True
                        mnuItem = messageMenuStrip.Items(4)
                        mnuItem.Visible = True
                        mnuItem.DropDownItems(1).Enabled = _updateScheduleRight
                        mnuItem.DropDownItems(2).Enabled = _manageScheduleRight
                        mnuItem.DropDownItems(2).Visible = True
                        'check to see if schedules should be shown.
                        showSchedules()
                        'highlight selection in scheduler menu
                        highlightMenuListView(CType(MenuListView.SelectedItems(0).Tag, Object).msg_type_id)
                        ' Tag is read late-bound. The entry's msg_type_id is stored only after the
                        ' schedule sheet has been drawn and highlighted.
                        _lastMenuClick = CType(MenuListView.SelectedItems(0).Tag, Object).msg_type_id

                    ElseIf CType(MenuListView.SelectedItems(0).Tag, Object).msg_class_id = "" And CType(MenuListView.SelectedItems(0).Tag, Object).msg_type_id = "-2" Then
                        ' An empty class id with type "-2" marks the compose entry. After
                        ' composeMsg runs, the selection moves to the item whose menu_name equals
                        ' the translated "Asset Diagnostic", so the list shows that folder in the
                        ' current language.
                        composeMsg()
                        For Each item In MenuListView.Items
                            If item.Tag.menu_name = Global.belmemex.util.MultiLang.Translate("Asset Diagnostic") Then
                                item.selected = True
                                Exit For
                            End If
                        Next
                        ' Refreshes the list from the newly selected item before the menu items
                        ' are adjusted.
                        ChangeListMenuListViewSelection()
                        Dim mnuItem As System.Windows.Forms.ToolStripMenuItem = messageMenuStrip.Items(2)
                        mnuItem.DropDownItems(2).Enabled = False
                        messageMenuStrip.Items(4).Visible = False
                    ElseIf CType(MenuListView.SelectedItems(0).Tag, Object).msg_class_id = "-1" And CType(MenuListView.SelectedItems(0).Tag, Object).msg_type_id = "-1" Then
                        ' Class "-1" with type "-1", and class "2", only refresh the list. They
                        ' leave the menu items as the reset above set them.
                        ChangeListMenuListViewSelection()
                    ElseIf CType(MenuListView.SelectedItems(0).Tag, Object).msg_class_id = "2" Then
                        ChangeListMenuListViewSelection()

                    Else
                        ' For any other folder, item 1's first entry is shown only when the
                        ' focused item's tooltip is the translated "Trash". That entry and the
                        ' second entry stay disabled either way. FocusedItem is read here, not
                        ' SelectedItems.
                        Dim mnuItem As System.Windows.Forms.ToolStripMenuItem = messageMenuStrip.Items(1)
                        If Not sender.FocusedItem.toolTipText = Global.belmemex.util.MultiLang.Translate("Trash") Then
                            mnuItem.DropDownItems(0).Visible = False
                            mnuItem.DropDownItems(1).Enabled = False
                        Else
                            mnuItem.DropDownItems(0).Visible = True
                            mnuItem.DropDownItems(0).Enabled = False
                            mnuItem.DropDownItems(1).Enabled = False
                        End If
                        ChangeListMenuListViewSelection()
                        mnuItem = messageMenuStrip.Items(2)
                        mnuItem.DropDownItems(2).Enabled = False
                        messageMenuStrip.Items(4).Visible = False

                    End If
            End Select

        Catch ex As Exception
        End Try
        ' Restored on the normal path only; the early Exit Sub above returns before reaching this
        ' line.
        System.Windows.Forms.Cursor.Current = Cursors.AppStarting
    End Sub

#End Region

#Region "Schedule Methods"

    ''' <summary>
    ''' Brings back the subject list and hides the spreadsheet without disposing it; the show
    ''' methods dispose it themselves on the next rebuild.
    ''' </summary>
    Private Sub clearSchedules()
        Try
            SubjectListView.Visible = True
            If fpsSchedules IsNot Nothing Then fpsSchedules.Visible = False
        Catch ex As Exception
            Return
        End Try
    End Sub


    ''' <summary>
    ''' Public entry so other code can refresh the view. showSchedules does nothing unless the
    ''' scheduler entry is selected.
    ''' </summary>
    Public Sub updateSchedules()
        showSchedules()
    End Sub


    ''' <summary>
    ''' The "Work" component reference is fetched once and reused by both work views.
    ''' </summary>
    Private Sub showWorkRequests()
        Try
            SubjectListView.Visible = False
            If _workOrderRef Is Nothing Then
                _workOrderRef = MyBase.UI.getcomponentRef("Work")
            End If

            Dim siteSite As String = ""
            ' The site filter is filled only when the active-asset toggle is off. For example, a
            ' selected segment gives its segment_site, a site gives its site_code, and any other
            ' node type leaves the empty string.
            If Not _showActiveAssetMsgTSM.Checked Then
                Select Case MyBase.UI.activeselection.nodetype.ToString
                    Case "asset"
                        siteSite = MyBase.UI.activeselection.asset.asset_segmentsite
                    Case "segment"
                        siteSite = MyBase.UI.activeselection.segment.segment_site
                    Case "site"
                        siteSite = MyBase.UI.activeselection.site.site_code
                End Select
            End If

            ' The argument order must stay the same as in showWorkOrders and showSchedules,
            ' because each component method receives this same array.
            Dim args() = {_lastDaysToShow, _nextDaysToShow, siteSite, _scheduleAuditFilterArrayList, _scheduleAssignedAgentFilterArrayList, _scheduleCreatedAgentFilterArrayList}
            ' The previous control is disposed before it is replaced. A Nothing result becomes a
            ' new FpSpread so the following lines still have a control to work on.
            If fpsSchedules IsNot Nothing Then fpsSchedules.Dispose()
            fpsSchedules = _workOrderRef.methodinterface("getfpsworkrequests", args)


            If fpsSchedules Is Nothing Then
                fpsSchedules = New FpSpread
            End If
            Dim fpSched As FarPoint.Win.Spread.FpSpread = fpsSchedules
            Global.belmemex.util.MultiLang.TranslateSpreadSheet(fpSched)
            fpsSchedules = fpSched

            ' The item count in the status bar uses the translated "Items: {0}" format.
            Me.StatusBar1.Text = Global.belmemex.util.MultiLang.TranslateFormat("Items: {0}", fpsSchedules.ActiveSheet.RowCount)

            ' The control is docked to fill the panel and gets ContextMenu1. The compose combo and
            ' its label are hidden while a sheet is shown.
            PanelNoteList.Controls.Add(fpsSchedules)
            fpsSchedules.Dock = DockStyle.Fill
            fpsSchedules.ContextMenu = Me.ContextMenu1
            rtbMessage.Text = ""
            ComboBox1.Items.Clear()
            ComboBox1.Text = ""
            ComboBox1.Visible = False
            Label2.Visible = False
            fpsSchedules.Visible = True
            _remoteSubMenu.Visible = True

            ' Handlers are attached to each new control; since the old one was disposed, they do
            ' not pile up on a single control.
            AddHandler fpsSchedules.CellClick, AddressOf FPSRemote_CellClick
            AddHandler fpsSchedules.AutoSortedColumn, AddressOf FPSSchedule_AutoSorted
            AddHandler fpsSchedules.AutoSortingColumn, AddressOf FPSSchedule_PreColumnSort

            ' Re-applies the remembered column sort to the freshly loaded rows.
            If _lastColumnSortedIndex Then
                fpsSchedules.ActiveSheet.SortRows(_lastColumnSortedIndex, Not _lastColumnSortedAscending, False)
            End If

            ' Makes the first row active and shows its column 3 text in the message box and column
            ' 4 in the agent label. With no rows, the message box stays cleared.
            If fpsSchedules.ActiveSheet.Rows.Count > 0 Then
                fpsSchedules.ActiveSheet.ActiveRowIndex = 0
                rtbMessage.Text = fpsSchedules.ActiveSheet.Cells(0, 3).Text
                lblAgent.Text = fpsSchedules.ActiveSheet.Cells(0, 4).Text
            End If

            drawFPSColors("", False)
            ' Item 5 is shown only by the two work views; the click handler hides it again.
            messageMenuStrip.Items(5).Visible = True
        Catch ex As Exception
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Follows showWorkRequests step by step but calls "getfpsworkorders" and does not run
    ''' TranslateSpreadSheet on the result.
    ''' </summary>
    Private Sub showWorkOrders()
        Try
            SubjectListView.Visible = False
            If _workOrderRef Is Nothing Then
                _workOrderRef = MyBase.UI.getcomponentRef("Work")
            End If

            Dim siteSite As String = ""
            If Not _showActiveAssetMsgTSM.Checked Then
                Select Case MyBase.UI.activeselection.nodetype.ToString
                    Case "asset"
                        siteSite = MyBase.UI.activeselection.asset.asset_segmentsite
                    Case "segment"
                        siteSite = MyBase.UI.activeselection.segment.segment_site
                    Case "site"
                        siteSite = MyBase.UI.activeselection.site.site_code
                End Select
            End If

            Dim args() = {_lastDaysToShow, _nextDaysToShow, siteSite, _scheduleAuditFilterArrayList, _scheduleAssignedAgentFilterArrayList, _scheduleCreatedAgentFilterArrayList}
            If fpsSchedules IsNot Nothing Then fpsSchedules.Dispose()
            fpsSchedules = _workOrderRef.methodinterface("getfpsworkorders", args)

            If fpsSchedules Is Nothing Then
                fpsSchedules = New FpSpread
            End If

            Me.StatusBar1.Text = Global.belmemex.util.MultiLang.TranslateFormat("Items: {0}", fpsSchedules.ActiveSheet.RowCount)

            PanelNoteList.Controls.Add(fpsSchedules)
            fpsSchedules.Dock = DockStyle.Fill
            fpsSchedules.ContextMenu = Me.ContextMenu1
            rtbMessage.Text = ""
            ComboBox1.Items.Clear()
            ComboBox1.Text = ""
            ComboBox1.Visible = False
            Label2.Visible = False
            fpsSchedules.Visible = True
            _remoteSubMenu.Visible = True
            AddHandler fpsSchedules.CellClick, AddressOf FPSRemote_CellClick
            AddHandler fpsSchedules.AutoSortedColumn, AddressOf FPSSchedule_AutoSorted
            AddHandler fpsSchedules.AutoSortingColumn, AddressOf FPSSchedule_PreColumnSort

            If _lastColumnSortedIndex Then
                fpsSchedules.ActiveSheet.SortRows(_lastColumnSortedIndex, Not _lastColumnSortedAscending, False)
            End If

            If fpsSchedules.ActiveSheet.Rows.Count > 0 Then
                fpsSchedules.ActiveSheet.ActiveRowIndex = 0
                rtbMessage.Text = fpsSchedules.ActiveSheet.Cells(0, 3).Text
                lblAgent.Text = fpsSchedules.ActiveSheet.Cells(0, 4).Text
            End If

            drawFPSColors("", False)
            messageMenuStrip.Items(5).Visible = True
        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub showSchedules()

        Try
            ' Item 4 is set visible both at the start and at the end, whether or not the scheduler
            ' entry is selected.
            messageMenuStrip.Items(4).Visible = True ' added because it seems ok at this point and does allow you to use some menus or can access some right clicks
            If MenuListView.SelectedItems.Count > 0 Then
                If isSchedulerSelected() Then

                    ' Before the rebuild, reads the schedule id of the active row from the old
                    ' sheet, using the index of "as_schedule_id" in its "audits" table. Without
                    ' that table, the id stays empty and the index stays 0.
                    Dim scheduleId As String = ""
                    Dim ds As DataSet
                    Dim scheduleColumnIdx As Integer = 0
                    If fpsSchedules IsNot Nothing Then
                        If fpsSchedules.ActiveSheet IsNot Nothing Then
                            ds = TryCast(fpsSchedules.ActiveSheet.DataSource, DataSet)
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("audits") Then
                                scheduleColumnIdx = ds.Tables("audits").Columns.IndexOf("as_schedule_id")
                                If fpsSchedules.ActiveSheet.Rows.Count > 0 Then

                                    scheduleId = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, scheduleColumnIdx).Text

                                End If
                            End If
                        End If
                    End If

                    SubjectListView.Visible = False
                    If _scheduleRef Is Nothing Then
                        ' The "scheduler" component reference is fetched once and then reused.
                        _scheduleRef = MyBase.UI.getcomponentRef("scheduler")
                    End If
                    Dim siteSite As String = ""
                    If Not _showActiveAssetMsgTSM.Checked Then
                        Select Case MyBase.UI.activeselection.nodetype.ToString
                            Case "asset"
                                siteSite = MyBase.UI.activeselection.asset.asset_segmentsite
                            Case "segment"
                                siteSite = MyBase.UI.activeselection.segment.segment_site
                            Case "site"
                                siteSite = MyBase.UI.activeselection.site.site_code
                        End Select
                    End If

                    Dim args() = {_lastDaysToShow, _nextDaysToShow, siteSite, _scheduleAuditFilterArrayList, _scheduleAssignedAgentFilterArrayList, _scheduleCreatedAgentFilterArrayList}
                    If fpsSchedules IsNot Nothing Then fpsSchedules.Dispose()
                    fpsSchedules = _scheduleRef.methodinterface("getfpsschedules", args)
                    If fpsSchedules Is Nothing Then
                        fpsSchedules = New FpSpread
                    Else
                        ds = fpsSchedules.ActiveSheet.DataSource
                    End If

                    Dim fpSched As FarPoint.Win.Spread.FpSpread = fpsSchedules
                    ' Translation must run before the column loop, because the loop compares
                    ' column labels with translated text.
                    Global.belmemex.util.MultiLang.TranslateSpreadSheet(fpSched)
                    fpsSchedules = fpSched

                    ' The Asset column is hidden when the active-asset toggle is on, since every
                    ' row then concerns one asset.
                    For Each column As FarPoint.Win.Spread.Column In fpsSchedules.ActiveSheet.Columns
                        If column.Label = Global.belmemex.util.MultiLang.Translate("Asset") Then
                            column.Visible = Not _showActiveAssetMsgTSM.Checked
                        End If
                    Next
                    Me.StatusBar1.Text = Global.belmemex.util.MultiLang.TranslateFormat("Items: {0}", fpsSchedules.ActiveSheet.RowCount)
                    fpsSchedules.Visible = True
                    PanelNoteList.Controls.Add(fpsSchedules)
                    fpsSchedules.Dock = DockStyle.Fill
                    fpsSchedules.ContextMenu = Me.ContextMenu1
                    ' Schedules get their own cell-click handler, plus mouse-down, child-view and
                    ' row-expand handlers, which the work views do not attach.
                    AddHandler fpsSchedules.CellClick, AddressOf FPSSchedules_CellClick
                    AddHandler fpsSchedules.MouseDown, AddressOf FPSSchedule_Event_MouseDown
                    AddHandler fpsSchedules.ChildViewCreated, AddressOf FPSSchedule_ChildViewCreated
                    AddHandler fpsSchedules.AutoSortedColumn, AddressOf FPSSchedule_AutoSorted
                    AddHandler fpsSchedules.AutoSortingColumn, AddressOf FPSSchedule_PreColumnSort
                    AddHandler fpsSchedules.Expand, AddressOf FPSSchedule_RowExpanded

                    rtbMessage.Text = ""
                    ComboBox1.Items.Clear()
                    ComboBox1.Text = ""
                    ComboBox1.Visible = False
                    Label2.Visible = False

                    If _lastColumnSortedIndex Then
                        fpsSchedules.ActiveSheet.SortRows(_lastColumnSortedIndex, Not _lastColumnSortedAscending, False)
                    End If

                    ' Runs after the sort so the row found is its sorted position. For example, if
                    ' the saved id moved from row 3 to row 7, row 7 becomes active. If the id is
                    ' not found, the active row is left unchanged.
                    If scheduleId <> "" Then
                        For r As Integer = 0 To fpsSchedules.ActiveSheet.Rows.Count - 1
                            If fpsSchedules.ActiveSheet.Cells(r, scheduleColumnIdx).Text = scheduleId Then
                                fpsSchedules.ActiveSheet.ActiveRowIndex = r
                                Exit For
                            End If
                        Next
                    End If

                    drawFPSColors("", True)
                End If
            End If
            messageMenuStrip.Items(4).Visible = True ' added because it seems ok at this point and does allow you to use some menus or can access some right clicks
        Catch ex As Exception
            ' Unlike the other methods, failures here are shown to the user in a message box.
            MessageBox.Show(ex.Message)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Before an automatic sort, clears the sort indicator on every column of the late-bound
    ''' sender's active sheet. This way no indicator stays on a column sorted earlier.
    ''' </summary>
    Private Sub FPSSchedule_PreColumnSort(sender As Object, e As AutoSortingColumnEventArgs)
        Try
            For Each column As FarPoint.Win.Spread.Column In sender.ActiveSheet.Columns
                column.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
                column.ShowSortIndicator = False
            Next
        Catch ex As Exception
            Return
        End Try
    End Sub

#End Region

#End Region


End Class
