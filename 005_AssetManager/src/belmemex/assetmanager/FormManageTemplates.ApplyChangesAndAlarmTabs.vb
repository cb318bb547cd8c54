' Saves the template editor's alarm, fault zone text and measurement location description edits to
' the database, and builds the nested tab interface used to edit alarm limits. applyTheChanges
' writes each dataset whose dirty flag is set and clears only the flags whose save succeeded. It
' then renames the matching template node in the left tree, found by a recursive search.
' loadMotorSelectionTabs builds section tabs, each holding technology tabs with a list view of
' test points, and loads the limits of the first point found. Clicks and key releases in those
' list views go through processAAEvent to loadAAMLocTextBoxes, which fills the eight limit boxes
' from the global template rows and the matching rows of _tabsDataSet.
Imports Common.Error
Imports device.DrBacLie
Imports prediction
Imports belmemex.cacheBLL.PdmObject
Imports belmemex.util
Imports Newtonsoft.Json
Imports belmemex.util.excel

Namespace belmemex.assetmanager
Partial Public Class FormManageTemplates
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns False when _tabsDataSet is Nothing, when either Try block throws, or when the
    ''' template name fails validation. A save call that returns False shows a message and keeps its
    ''' dirty flag, but does not by itself change the result.
    ''' </summary>
    Private Function applyTheChanges() As Boolean
        Dim sMessage As String
        Dim success As Boolean = True
        ' Reset to the default cursor at the end; both Try blocks catch every exception, so that
        ' reset is always reached.
        Cursor.Current = Cursors.WaitCursor

        If _tabsDataSet Is Nothing Then
            success = False
        End If

        Try
            If success Then
                Dim AA_save_success As Boolean
                Dim FZ_save_success As Boolean
                Dim MDB_save_success As Boolean

                If _AADataSetUpdated Then
                    ' Serializes the whole _tabsDataSet into data_value of the first row of the
                    ' user AA dataset, so that dataset must already hold at least one row or the
                    ' Catch below runs.
                    _userAADataSet.Tables(0).Rows(0)("data_value") = General.DataSetToByteArray(_tabsDataSet)
                    ' lc_IsPending is set to 2 in Advanced mode and to 0 in any other mode.
                    If UI.getAppMode = AppMode.Advanced Then
                        _userAADataSet.Tables(0).Rows(0)("lc_IsPending") = 2
                    Else
                        _userAADataSet.Tables(0).Rows(0)("lc_IsPending") = 0
                    End If
                    AA_save_success = CBool(PdO.editUserAA(_userAADataSet, UI.activeSelection.site.site_code))
                End If

                If _dsFZUpdated Then
                    FZ_save_success = CBool(PdO.editUserFaultzoneText(_dsFZText, UI.activeSelection.site.site_code))
                End If

                If _dsMlocDescUpdated Then
                    MDB_save_success = CBool(PdO.editUserMlocBaseTypeDesc(_dsMlocDesc, UI.activeSelection.site.site_code))
                End If

                ' A message is shown only for a dataset that was dirty and whose save returned
                ' False. Each phrase is translated on its own and joined with " and ". For
                ' example, failed alarm and description saves give "Unable to update Alarms and
                ' Measurement Location Descriptions in database."
                If (_AADataSetUpdated And Not AA_save_success) Or
                    (_dsFZUpdated And Not FZ_save_success) Or
                    (_dsMlocDescUpdated And Not MDB_save_success) Then
                    Dim add_comma = False
                    sMessage = MultiLang.Translate("Unable to update ")
                    If _AADataSetUpdated And Not AA_save_success Then
                        sMessage &= MultiLang.Translate("Alarms")
                        add_comma = True
                    End If
                    If _dsFZUpdated And Not FZ_save_success Then
                        If add_comma Then sMessage &= MultiLang.Translate(" and ")
                        sMessage &= MultiLang.Translate("Faultzone Text")
                        add_comma = True
                    End If
                    If _dsMlocDescUpdated And Not MDB_save_success Then
                        If add_comma Then sMessage &= MultiLang.Translate(" and ")
                        sMessage &= MultiLang.Translate("Measurement Location Descriptions")
                    End If
                    sMessage += MultiLang.Translate(" in database.")
                    MessageBox.Show(sMessage, MultiLang.Translate("Manage Templates"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' Flags are cleared only for saves that succeeded, so a failed part stays dirty
                ' for the next apply while saved parts are not sent again.
                If _AADataSetUpdated And AA_save_success Then
                    _AADataSetUpdated = False
                End If

                If _dsFZUpdated And FZ_save_success Then
                    _dsFZUpdated = False
                End If

                If _dsMlocDescUpdated And MDB_save_success Then
                    _dsMlocDescUpdated = False
                End If
            End If
        Catch ex As Exception
            ' Any exception here, including a missing first row, leaves the flags of parts not yet
            ' reached unchanged and skips the rename step.
            MessageBox.Show(MultiLang.Translate("Unable to update database"), MultiLang.Translate("Manage Templates"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            success = False
        End Try

        Try
            If success Then
                ' Uses the same first row that was just saved, so the tree is renamed with the
                ' tmp_name that went to the database.
                With _userAADataSet.Tables(0).Rows(0)
                    If stringSanitizer.IsValidString(CStr(.Item("tmp_name"))) Then
                        ' by_agent_uuid is read with ToString so a DBNull becomes an empty string,
                        ' the same way RecursiveNodeFind reads it. The other columns use CStr,
                        ' which throws on DBNull and lands in the Catch below.
                        UpdateNameInTreeView(CStr(.Item("tmp_name")), CStr(.Item("user_g_aa_id")), CStr(.Item("by_agent_site")), .Item("by_agent_uuid").ToString, CStr(.Item("as_db_site")), CStr(.Item("as_db_id")), CStr(.Item("as_type_code")), CStr(.Item("tmp_id")))
                    Else
                        MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        success = False
                    End If
                End With
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error updating name on Manage Template tree."), MultiLang.Translate("Manage Templates"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            success = False
        End Try
        Cursor.Current = Cursors.Default
        Return success
    End Function

    ''' <summary>
    ''' Updates both the node caption and the tmp_name of the DataRow kept in the node's tag, so the
    ''' tree and its backing row agree. When no node matches, nothing changes.
    ''' </summary>
    Private Sub UpdateNameInTreeView(new_name As String, user_g_aa_id As String, by_agent_site As String, by_agent_uuid As String,
                                     as_db_site As String, as_db_id As String, as_type_code As String, tmp_id As String)
        Dim tree_node As TreeNode

        ' The search starts at the TreeView itself, which RecursiveNodeFind reaches through
        ' late-bound access to Nodes.
        tree_node = RecursiveNodeFind(TreeViewLeft, user_g_aa_id, by_agent_site, by_agent_uuid, as_db_site, as_db_id, as_type_code, tmp_id)

        If tree_node IsNot Nothing Then
            Dim temp_tag As TreeViewTag

            temp_tag = CType(tree_node.Tag, TreeViewTag)
            Dim row As DataRow = temp_tag.row
            tree_node.Text = new_name
            row.Item("tmp_name") = new_name
        End If

    End Sub

    ''' <summary>
    ''' Depth-first search in node order that returns the first template node whose row matches the
    ''' given identifiers. Folder nodes are searched recursively, and nodes with any other tag type
    ''' are skipped. parent_node is typed Object so both a TreeView and a TreeNode can be passed.
    ''' </summary>
    Private Function RecursiveNodeFind(parent_node As Object, user_g_aa_id As String, by_agent_site As String, by_agent_uuid As String,
                                       as_db_site As String, as_db_id As String, as_type_code As String, tmp_id As String) As TreeNode
        Dim temp_node As TreeNode
        Dim temp_tag As TreeViewTag

        Dim rtn_node As TreeNode = Nothing
        Try
            For Each temp_node In parent_node.Nodes
                temp_tag = CType(temp_node.Tag, TreeViewTag)
                If temp_tag.type = "template" Then
                    Dim row As DataRow = temp_tag.row
                    ' VB And does not short-circuit, so every comparison is evaluated for each
                    ' template row. by_agent_uuid goes through ToString so a DBNull value matches
                    ' an empty string.
                    If CBool(row.Item("user_g_aa_id") = user_g_aa_id And
                         row.Item("by_agent_uuid").ToString = by_agent_uuid And
                         row.Item("as_db_site") = as_db_site And
                         row.Item("as_db_id") = as_db_id And
                         row.Item("as_type_code") = as_type_code And
                         row.Item("tmp_id") = tmp_id) Then
                        rtn_node = temp_node
                        Exit For
                    End If

                ElseIf temp_tag.type = "folder" Then
                    ' A match found inside a folder stops the loop at every level on the way back
                    ' up.
                    rtn_node = RecursiveNodeFind(temp_node, user_g_aa_id, by_agent_site, by_agent_uuid, as_db_site, as_db_id, as_type_code, tmp_id)
                    If rtn_node IsNot Nothing Then
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            ' An exception returns Nothing from this level only. Each recursive call catches its
            ' own errors, so a failure inside one folder lets the caller go on with that folder's
            ' siblings.
            rtn_node = Nothing
        End Try

        Return rtn_node

    End Function

    Private Sub loadMotorSelectionTabs(current_selected_node_datarow As DataRow)
        Dim sub_row As DataRow
        Dim local_tab_page As TabPage
        Dim drNew As DataRow
        Dim arDr() As DataRow
        Dim local_inner_tab_control As TabControl

        ' The panel is emptied and hidden while the tabs are rebuilt, then shown again once the
        ' new outer tab control is added.
        PanelAATabControl.Controls.Clear()
        PanelAATabControl.Visible = False

        ' Cleared because loadTabPage appends every non-empty list view built during this call.
        _listViewPtrList.Clear()
        _tabControlBoxAA = New TabControl
        _tabControlBoxAA.Alignment = TabAlignment.Left
        _tabControlBoxAA.Dock = DockStyle.Fill
        ' The outer tabs are aligned on the left and hold one tab per section row. Each section
        ' tab holds an inner tab control with one tab per technology.
        AddHandler _tabControlBoxAA.SelectedIndexChanged, AddressOf TabControlMotorSection_SelectedIndexChanged

        ' All we want to do in this section for now is to get a listing of 
        ' Sections by the current asset type...  
        Dim dsMain As DataSet = PdO.getBelmeMexSectionsByAsTypeList(current_selected_node_datarow.Item("as_db_site"), current_selected_node_datarow.Item("as_db_id"), current_selected_node_datarow.Item("as_type_code"), False)

        ' The copy is taken before RemoveDuplicateSections. The outer loop then walks the reduced
        ' set, while the technology lookup for each section id still sees every row of the
        ' original.
        Dim dsMainCopy As DataSet = dsMain.Copy

        dsMain = RemoveDuplicateSections(dsMain)

        ' Each row here represents a section...
        For Each sub_row In dsMain.Tables("section_by_asset_type").Rows

            ' Create the new section tab
            Dim section_tab_page As New TabPage(CStr(sub_row.Item("belmemex_as_sect_name")))
            ' The section tab will need an inside tab control for the technologies.
            local_inner_tab_control = New TabControl
            local_inner_tab_control.Alignment = TabAlignment.Top
            local_inner_tab_control.Dock = DockStyle.Fill

            ' Now we need to create another data table that lists all technologies for a
            ' Specific belmemex_as_sect_id 
            arDr = dsMainCopy.Tables("section_by_asset_type").Select("belmemex_as_sect_id = " & sub_row.Item("belmemex_as_sect_id"))

            For Each drNew In arDr
                ' One technology tab per matching row, titled by its class name. loadTabPage fills
                ' it and may add its list view to _listViewPtrList.
                local_tab_page = New TabPage(CStr(drNew("belmemex_class_name")))
                loadTabPage(local_tab_page, CStr(sub_row.Item("belmemex_as_sect_id")), CStr(drNew("belmemex_tech_class_id")))
                local_inner_tab_control.Controls.Add(local_tab_page)
            Next

            ' Now add the parent tab control to the section tab page...
            section_tab_page.Controls.Add(local_inner_tab_control)
            ' Now add this section tab to the section tab control
            _tabControlBoxAA.Controls.Add(section_tab_page)

            ' Each inner tab control gets its own handler, attached after its technology tabs are
            ' built.
            AddHandler local_inner_tab_control.SelectedIndexChanged, AddressOf TabControlTech_SelectedIndexChanged
        Next

        PanelAATabControl.Controls.Add(_tabControlBoxAA)
        PanelAATabControl.Visible = True

        ' We want to select a listview before calling the load routine
        Dim listview As ListView
        ' Requires at least one technology tab with test points, because only non-empty list views
        ' are stored in the list. With none, there is nothing to select.
        If _listViewPtrList.Count = 0 Then Exit Sub
        ' The list holds only list views with items, so item 0 exists below.
        listview = CType(_listViewPtrList(0), ListView)
        ' Its tabs come to the front (the first technology may have no test points), so the list
        ' shown is the one whose point the boxes below hold.
        _tabControlBoxAA.SelectedTab = CType(listview.Parent.Parent.Parent, TabPage)
        ' listview.Parent is the technology tab and its parent is the inner tab control, so this
        ' brings the matching technology tab to the front.
        CType(listview.Parent.Parent, TabControl).SelectedTab = CType(listview.Parent, TabPage)
        listview.Select()
        ' Selecting the item in code makes SelectedIndices(0) valid below, the same path a user
        ' click takes through processAAEvent.
        listview.Items(0).Selected = True

        _currentlyAASelectedListView = listview

        Dim selected_list_item As ListViewItem
        Dim selected_list_item_tag As MyAAListViewTag

        selected_list_item = _currentlyAASelectedListView.Items(_currentlyAASelectedListView.SelectedIndices(0))
        selected_list_item_tag = CType(selected_list_item.Tag, MyAAListViewTag)

        loadAAMLocTextBoxes(selected_list_item_tag.key, selected_list_item_tag.belmemex_eu_name, selected_list_item_tag.belmemex_as_sect_id)

        ' Records which test point the text boxes currently show.
        _currentlyAASelectedListViewKey = selected_list_item_tag.key

    End Sub

    ''' <summary>
    ''' Builds one single-column list view for a section and technology pair, wires its click and
    ''' key handlers, fills it, and places it on the given tab.
    ''' </summary>
    Private Sub loadTabPage(ByRef new_tab_page As TabPage, belmemex_as_sect_id As String, belmemex_tech_class_id As String)
        Dim listView1 As ListView = New ListView

        ' Initialize the ColumnHeader.
        _columnHeader1 = New System.Windows.Forms.ColumnHeader

        ' Only one column is used.
        listView1.Columns.AddRange(New ColumnHeader() {_columnHeader1})
        ' The _columnHeader1 field is replaced on each call, so afterwards it refers to the column
        ' of the last list view built.
        _columnHeader1.Width = 1500

        listView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, AnchorStyles)
        listView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        listView1.Dock = System.Windows.Forms.DockStyle.Fill
        listView1.View = View.Details
        listView1.FullRowSelect = True
        listView1.HeaderStyle = ColumnHeaderStyle.None
        listView1.MultiSelect = False
        listView1.Scrollable = True
        ' Keeps the selected test point highlighted while focus is in the limit text boxes.
        listView1.HideSelection = False

        AddHandler listView1.Click, AddressOf listViewNew_Click
        AddHandler listView1.KeyUp, AddressOf listViewNew_KeyUp

        addTestPointsToListView(listView1, belmemex_as_sect_id, belmemex_tech_class_id)

        ' We will only add the listview to the datasetptr list IF it has items that were added
        If listView1.Items.Count > 0 Then
            ' Only non-empty list views are recorded, which loadMotorSelectionTabs relies on when
            ' it picks the first list view to select.
            _listViewPtrList.Add(listView1)
        End If

        new_tab_page.Dock = DockStyle.Fill
        new_tab_page.Controls.Add(listView1)
    End Sub

    ''' <summary>
    ''' Rows are filtered by section id and technology class id as quoted strings, and sorted by
    ''' ordering_seq. Each item shows the display column and carries the base type id, section id
    ''' and EU name in its tag.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef new_list_view As ListView, belmemex_as_sect_id As String, belmemex_tech_class_id As String)

        new_list_view.Items.Clear()
        ' Foreach global AA mloc, put it onto the list of 
        ' global mlocs...

        Dim arDr() As DataRow = _globalAATemplateDS.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and belmemex_tech_class_id = '" & belmemex_tech_class_id & "'", "ordering_seq")
        Dim drNew As DataRow

        For Each drNew In arDr
            Dim listItem As ListViewItem
            listItem = New ListViewItem(drNew("display").ToString)
            Dim tag As New MyAAListViewTag
            tag.key = CStr(drNew("belmemex_mloc_base_type_id"))
            tag.belmemex_as_sect_id = CStr(drNew("belmemex_as_sect_id"))

            If drNew("belmemex_eu_name") Is DBNull.Value Then
                ' A null EU name becomes an empty string, so later code receives a String.
                tag.belmemex_eu_name = ""
            Else
                tag.belmemex_eu_name = CStr(drNew("belmemex_eu_name"))
            End If

            listItem.Tag = tag
            new_list_view.Items.Add(listItem)
        Next
    End Sub

    Private Sub listViewNew_KeyUp(sender As Object, e As KeyEventArgs)
        ' Key releases and clicks share one handler, so arrow-key moves load the limits just as
        ' clicks do.
        processAAEvent(sender)
    End Sub

    Private Sub listViewNew_Click(sender As Object, e As EventArgs)
        processAAEvent(sender)
    End Sub

    ''' <summary>
    ''' Shared by click and key up. With nothing selected, as after a key released in an empty
    ''' selection, it does nothing.
    ''' </summary>
    Private Sub processAAEvent(sender As Object)
        ' The sender becomes the current list view even when nothing is selected. In that case the
        ' early exit leaves the previous key and text boxes in place.
        _currentlyAASelectedListView = CType(sender, ListView)
        If _currentlyAASelectedListView.SelectedIndices.Count = 0 Then Exit Sub
        Dim selected_list_item As ListViewItem
        Dim selected_list_item_tag As MyAAListViewTag

        selected_list_item = _currentlyAASelectedListView.Items(_currentlyAASelectedListView.SelectedIndices(0))
        selected_list_item_tag = CType(selected_list_item.Tag, MyAAListViewTag)

        loadAAMLocTextBoxes(selected_list_item_tag.key, selected_list_item_tag.belmemex_eu_name, selected_list_item_tag.belmemex_as_sect_id)
        _currentlyAASelectedListViewKey = selected_list_item_tag.key

    End Sub


    ''' <summary>
    ''' Fills the eight limit text boxes for one test point in one section. Each box's tag records
    ''' the global template row and the user's asset row, if one exists.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(belmemex_mloc_base_type_id As String, belmemex_eu_name As String, belmemex_as_sect_id As String)

        ' We will get two dataRows from global.  One datarow is always the global TYPICAL datarow.  And the other datarow is EITHER
        ' the typical datarow, or a different datarow
        Dim arDrGlobal() As DataRow = _globalAATemplateDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
        Dim drGlobal As DataRow

        Dim arDrAsset() As DataRow
        Dim drAsset As DataRow

        'clear entries before populating
        ClearAATextBoxes()
        ' Held True while the boxes are filled and set back to False at the end.
        _inTextBoxSetup = True

        For Each drGlobal In arDrGlobal
            Dim textbox_tag As New UserAATextBoxTag

            ' Looks for the user's own value for this global row by mloc id, section id and calc
            ' type. Only the first match is used, and when there is none the box is left empty.
            arDrAsset = _tabsDataSet.Tables(0).Select("belmemex_mloc_id = '" & drGlobal("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & drGlobal("calc_type") & "'")

            If arDrAsset.Length > 0 Then
                drAsset = arDrAsset(0)
            Else
                drAsset = Nothing
            End If

            'relate global calc_type_id to user_aa calc_type values
            ' where user_aa values are:
            ' 1 = 'Value >= '
            ' 2 = 'Value <='
            ' 3 = '% >= '
            ' 4 = '% <= '
            ' 5 = 'Alarm >= '
            ' 6 = 'Alarm <= '
            ' 7 = 'Alarm % >= '
            ' 8 = 'Alarm % <= '


            ' The EU is static, it comes from TYPICAL, so we don't need to worry about pulling that
            ' from the DS.

            Dim calc_type As String = drGlobal("calc_type").ToString

            ' calc_type chooses the target box. Values other than "1" to "8" are ignored, and a
            ' later global row with the same calc_type overwrites an earlier one. EU labels are
            ' set only for the absolute limits 1, 2, 5 and 6, not for the percentage ones.
            Select Case calc_type
                Case "1"
                    If drAsset Is Nothing Then
                        TextBoxAlertAbove1.Text = CStr("")
                    Else
                        TextBoxAlertAbove1.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    ' RowAsset is Nothing when the user has no value yet, while RowGlobal is
                    ' always set.
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlertAbove1.Tag = textbox_tag

                    ' belmemex_eu_name arrives from the list view tag, where
                    ' addTestPointsToListView has already turned a null into an empty string.
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If
                Case "2"
                    If drAsset Is Nothing Then
                        TextBoxAlertBelow2.Text = CStr("")
                    Else
                        TextBoxAlertBelow2.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlertBelow2.Tag = textbox_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If

                Case "3"
                    If drAsset Is Nothing Then
                        TextBoxAlertAbovePercent3.Text = CStr("")
                    Else
                        TextBoxAlertAbovePercent3.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlertAbovePercent3.Tag = textbox_tag

                Case "4"
                    If drAsset Is Nothing Then
                        TextBoxAlertBelowPercent4.Text = CStr("")
                    Else
                        TextBoxAlertBelowPercent4.Text = CStr(drAsset("value"))
                    End If

                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlertBelowPercent4.Tag = textbox_tag

                Case "5"
                    If drAsset Is Nothing Then
                        TextBoxAlarmAbove5.Text = CStr("")
                    Else
                        TextBoxAlarmAbove5.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlarmAbove5.Tag = textbox_tag

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If

                Case "6"
                    If drAsset Is Nothing Then
                        TextBoxAlarmBelow6.Text = CStr("")
                    Else
                        TextBoxAlarmBelow6.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlarmBelow6.Tag = textbox_tag

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If

                Case "7"
                    If drAsset Is Nothing Then
                        TextBoxAlarmAbovePercent7.Text = CStr("")
                    Else
                        TextBoxAlarmAbovePercent7.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlarmAbovePercent7.Tag = textbox_tag

                Case "8"
                    If drAsset Is Nothing Then
                        TextBoxAlarmBelowPercent8.Text = CStr("")
                    Else
                        TextBoxAlarmBelowPercent8.Text = CStr(drAsset("value"))
                    End If
                    textbox_tag.RowGlobal = drGlobal
                    textbox_tag.RowAsset = drAsset
                    TextBoxAlarmBelowPercent8.Tag = textbox_tag

            End Select
        Next

        ' Cleared only after every matching global row has been handled.
        _inTextBoxSetup = False
    End Sub

End Class
End Namespace
