' Builds and drives the list views on this form's tab pages and the panels they feed. loadTabPage
' and addTestPointsToListView fill one list per tab from _globalAADataSet. A click or key-up on
' that list goes through processAAEvent to loadAAMLocTextBoxes, which fills the eight threshold
' text boxes from _globalAADataSet and _tabsDataSet. loadTSTabPage fills a list of test names;
' selecting one goes through processTSEvent to loadTSBoxes and then LoadTestLocations, which
' rebuilds testLocationCB from _dsTestSetup. updateTSPanel applies _readOnly to a control tree,
' and SetTreeRightClickMenu and showAddModel_Click manage the context menu and the single Add
' Model window.
Imports ZenroLin
Imports System.Math
Imports System.Data.SqlClient
Imports AssetManager.ReportServiceReference
Imports belmemex.util
Imports belmemex.bll
Imports belmemex.bll.transfer
Imports belmemex.entities.vb
Imports belmemex.definitions

Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits BelmemexForm

    ''' <summary>
    ''' Creates a single-column list of measurement locations for one tab and adds it to the page,
    ''' routing a click or key-up to processAAEvent. Only lists that received at least one item are
    ''' recorded in _listViewPtrList, though empty ones are still placed on the page.
    ''' </summary>
    Private Sub loadTabPage(ByRef new_tab_page As TabPage, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)
        Dim newListView As New ListView
        ' _columnHeader1 is a form field, so after several tabs are loaded it refers only to the
        ' header of the most recently built list.
        _columnHeader1 = New ColumnHeader

        newListView.Columns.AddRange(New ColumnHeader() {_columnHeader1})
        ' With HeaderStyle None the header is hidden; this width keeps long display text on one
        ' row.
        _columnHeader1.Width = 1500


        newListView.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) _
                    Or (AnchorStyles.Left Or AnchorStyles.Right)), AnchorStyles)
        newListView.BorderStyle = BorderStyle.FixedSingle
        newListView.Dock = System.Windows.Forms.DockStyle.Fill
        newListView.View = View.Details
        newListView.FullRowSelect = True
        newListView.HeaderStyle = ColumnHeaderStyle.None
        newListView.MultiSelect = False
        newListView.Scrollable = True
        newListView.HideSelection = False
        AddHandler newListView.Click, AddressOf listViewNew_Click
        AddHandler newListView.KeyUp, AddressOf listViewNew_KeyUp


        ' Handlers are attached before filling, but Items.Add raises neither Click nor KeyUp, so
        ' filling does not run processAAEvent.
        addTestPointsToListView(newListView, belmemex_as_sect_id, belmemex_tech_class_id)


        If newListView.Items.Count > 0 Then
            _listViewPtrList.Add(newListView)
        End If
        new_tab_page.Dock = DockStyle.Fill
        new_tab_page.Controls.Add(newListView)

    End Sub

    ''' <summary>
    ''' Builds the test-name list for a tab from _dsTechSummary. Both ids go through CInt, so they
    ''' must be numeric strings. Each item shows test_name and carries its
    ''' belmemexTechSummaryAttribs object in Tag for processTSEvent.
    ''' </summary>
    Private Sub loadTSTabPage(ByRef new_tab_page As TabPage, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)

        With New QueryTestTech
            Dim names = .get_test_name_List(_dsTechSummary, CInt(belmemex_as_sect_id), CInt(belmemex_tech_class_id), Me.UI)
            Dim test_name As belmemexTechSummaryAttribs
            Dim newListView As New ListView
            Dim new_list_item As ListViewItem
            For index = 0 To names.Count - 1
                test_name = CType(names.Item(index), belmemexTechSummaryAttribs)
                new_list_item = New ListViewItem(test_name.test_name)
                new_list_item.Tag = test_name
                newListView.Items.Add(new_list_item)
            Next
            Dim newColumnHeader As New ColumnHeader
            newListView.Columns.AddRange(New ColumnHeader() {newColumnHeader})
            newColumnHeader.Width = 1500


            newListView.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) _
                        Or (AnchorStyles.Left Or AnchorStyles.Right)), AnchorStyles)
            newListView.BorderStyle = BorderStyle.FixedSingle
            newListView.Dock = System.Windows.Forms.DockStyle.Fill
            newListView.View = View.Details
            newListView.FullRowSelect = True
            newListView.HeaderStyle = ColumnHeaderStyle.None
            newListView.MultiSelect = False
            newListView.Scrollable = True
            newListView.HideSelection = False


            ' Only non-empty lists are tracked in _currentTSArrayList, while every list is still
            ' added to the page.
            If newListView.Items.Count > 0 Then
                _currentTSArrayList.Add(newListView)
            End If
            ' The handler is attached before item 0 is selected, so the selection on the next line
            ' fires SelectedIndexChanged and loads the boxes and locations for the first test at
            ' once. Swapping these two lines would leave the panel unfilled until the user picks
            ' an item.
            AddHandler newListView.SelectedIndexChanged, AddressOf lvTS_Click
            If newListView.Items.Count > 0 Then newListView.Items.Item(0).Selected = True

            new_tab_page.Dock = DockStyle.Fill
            new_tab_page.Controls.Add(newListView)

        End With

    End Sub


    ''' <summary>
    ''' Walks a container and its nested panels, setting each text box to ReadOnly = _readOnly and
    ''' every other control to Enabled = Not _readOnly. Members are reached by late binding, so any
    ''' object with a Controls collection is accepted.
    ''' </summary>
    Private Sub updateTSPanel(ByRef control_obj As Object)

        Dim total_height As Integer = 0
        Dim ypos(control_obj.controls.count - 1) As Integer
        Dim ctrlarray(control_obj.controls.count - 1) As Object
        Dim idx As Integer = 0
        Dim ct As Integer = 0
        For idx = 0 To control_obj.controls.count - 1
            ypos(idx) = control_obj.controls(idx).location.y
            ctrlarray(idx) = control_obj.controls(idx)
        Next
        ' Array.Sort with a key array reorders ctrlarray by each control's Y position. For
        ' example, controls at Y 40, 10 and 25 are visited in the order 10, 25, 40; controls with
        ' equal Y may come in either order.
        System.Array.Sort(ypos, ctrlarray)

        For idx = 0 To ctrlarray.Length - 1
            ' Only a control whose exact type is Panel is recursed into; types derived from Panel
            ' report other names and fall to the Else branch.
            If ctrlarray(idx).GetType().ToString().ToLower() = "system.windows.forms.panel" Then
                updateTSPanel(ctrlarray(idx))
                total_height += ctrlarray(idx).height
            Else
                ' A control without a settable ReadOnly or Enabled member raises at run time here,
                ' and the exception is dropped so the walk continues.
                Try
                    ' TextBox.ToString begins with the type name, which is what this substring
                    ' test matches.
                    If ctrlarray(idx).ToString().ToLower().Contains("textbox") Then
                        ctrlarray(idx).readonly = _readOnly
                    Else
                        ctrlarray(idx).enabled = Not _readOnly
                    End If
                Catch ex As Exception
                End Try
                ct = ctrlarray(idx).Location.Y
                If idx < ctrlarray.Length - 2 Then
                    If ctrlarray(idx + 1).Location.Y > ct + ctrlarray(idx).Height + total_height Then
                        total_height += ctrlarray(idx).height + total_height
                    End If
                End If
            End If
        Next
        control_obj.refresh()

    End Sub

    ''' <summary>
    ''' Rebuilds testLocationCB for the current _tsTestTypeID and _tsPDMAASSectId. The user's saved
    ''' location item picks the location group, every item of that group is listed, and the saved
    ''' item is preselected. If the source table is absent, the combo box is left as it was.
    ''' </summary>
    Private Sub LoadTestLocations()

        If _dsTestSetup.Tables("q_belmemex_ts_user_test_location") Is Nothing Then

        Else
            ' Filter values are wrapped in single quotes, so they are compared as text literals in
            ' the DataTable expression.
            Dim rows = _dsTestSetup.Tables("q_belmemex_ts_user_test_location").Select("test_type_id = '" + _tsTestTypeID + "' and belmemex_as_sect_id = '" + _tsPDMAASSectId + "'")
            Dim test_loc_id As Integer
            Dim test_loc_item_id As Integer
            If rows.Length > 0 Then
                test_loc_item_id = CInt(rows(0).Item("test_loc_item_id"))
                rows = _dsTestSetup.Tables("q_belmemex_test_loc_items_by_location").Select("test_loc_item_id = '" + test_loc_item_id.ToString() + "'")
                ' Maps the saved item to its parent location, so the list below shows every
                ' sibling item of that location.
                test_loc_id = CInt(rows(0).Item("test_loc_id"))
            Else
                ' With no saved entry, both ids fall back to 0, so the list shows the items whose
                ' test_loc_id is 0.
                test_loc_id = 0
                test_loc_item_id = 0
            End If

            rows = _dsTestSetup.Tables("q_belmemex_test_loc_items_by_location").Select("test_loc_id='" + test_loc_id.ToString + "'")
            testLocationCB.Items.Clear()
            ' Each entry is a ComboBox object used only to hold text and a tag. DisplayMember
            ' "Text" makes the list show its Text, while Tag keeps the item id as a string.
            testLocationCB.DisplayMember = "Text"
            Dim new_combobox As ComboBox
            Dim ordering_seq As Integer
            Dim name_str As String
            Dim test_loc_item_id_str As String
            Dim row_index As Integer = 0
            For idx = 0 To rows.Length - 1
                new_combobox = New ComboBox
                ordering_seq = CInt(rows(idx).Item("ordering_seq"))
                name_str = rows(idx).Item("name")
                test_loc_item_id_str = rows(idx).Item("test_loc_item_id")
                ' The string id is compared with the integer id through late-bound conversion;
                ' when several rows match, the last one wins.
                If test_loc_item_id_str = test_loc_item_id Then
                    row_index = idx
                End If
                ' Single-digit sequence numbers get an extra space so the dashes line up, e.g. 7
                ' gives "7  - Inlet" and 12 gives "12 - Inlet". A negative sequence gets no
                ' prefix.
                If ordering_seq >= 0 Then
                    If (ordering_seq < 10) Then
                        name_str = ordering_seq & "  - " & name_str
                    Else
                        name_str = ordering_seq & " - " & name_str
                    End If
                End If
                new_combobox.Text = name_str
                new_combobox.Tag = test_loc_item_id_str
                testLocationCB.Items.Add(new_combobox)
            Next
            ' row_index starts at 0, so when the saved item is not in the list, the first entry is
            ' selected.
            If testLocationCB.Items.Count > 0 Then testLocationCB.SelectedIndex = row_index

        End If


    End Sub

    Private Sub lvTS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        processTSEvent(sender)
    End Sub

    Private Sub lvTS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        processTSEvent(sender)
    End Sub

    ''' <summary>
    ''' Acts only when exactly one item is selected, which also skips the event raised when a
    ''' selection is cleared.
    ''' </summary>
    Private Sub processTSEvent(ByVal sender As Object)
        If sender.SelectedItems.count = 1 Then
            Dim attribs As belmemexTechSummaryAttribs = CType(sender.SelectedItems(0).tag, belmemexTechSummaryAttribs)
            loadTSBoxes(attribs)
            ' The attributes object is stored back in the item's Tag after loadTSBoxes has used
            ' it.
            sender.SelectedItems(0).tag = attribs
            ' LoadTestLocations runs after loadTSBoxes and reads _tsTestTypeID and
            ' _tsPDMAASSectId, so it uses whatever values they hold once loadTSBoxes returns.
            LoadTestLocations()
        End If
    End Sub


    ''' <summary>
    ''' Refills the list from q_belmemex_aa_mlocs_grp_by_asset_type for one section and technology
    ''' class, ordered by ordering_seq. Each item shows the display column and carries a
    ''' MyAAListViewTag keyed by the base type id.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef new_list_view As ListView, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)
        new_list_view.Items.Clear()
        Dim row As DataRow
        Dim rows = _globalAADataSet.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and belmemex_tech_class_id = '" & belmemex_tech_class_id & "'", "ordering_seq")
        For Each row In rows
            Dim new_list_item As New ListViewItem(row.Item("display").ToString())
            Dim tag As MyAAListViewTag
            tag = New MyAAListViewTag
            tag.key = CType(row.Item("belmemex_mloc_base_type_id"), String)
            tag.belmemex_as_sect_id = CType(row.Item("belmemex_as_sect_id"), String)

            ' A null unit name becomes an empty string, so later code always receives a String
            ' rather than DBNull.
            If row.Item("belmemex_eu_name") Is DBNull.Value Then
                tag.belmemex_eu_name = ""
            Else
                tag.belmemex_eu_name = CType(row.Item("belmemex_eu_name"), String)
            End If
            new_list_item.Tag = tag
            new_list_view.Items.Add(new_list_item)
        Next

    End Sub


    Private Sub listViewNew_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        processAAEvent(sender)

    End Sub

    Private Sub listViewNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        processAAEvent(sender)

    End Sub

    Private Sub processAAEvent(ByVal sender As Object)
        Dim tag As MyAAListViewTag
        ' The sender is stored as the current list before the selection check, so it changes even
        ' when nothing is selected.
        _currentlyAASelectedListView = CType(sender, ListView)
        If _currentlyAASelectedListView.SelectedIndices.Count = 0 Then Return
        ' MultiSelect is off in loadTabPage, so index 0 is the only selection.
        Dim item As ListViewItem = _currentlyAASelectedListView.Items(_currentlyAASelectedListView.SelectedIndices.Item(0))

        tag = CType(item.Tag, MyAAListViewTag)
        loadAAMLocTextBoxes(tag.key, tag.belmemex_eu_name, tag.belmemex_as_sect_id)
        ' The key is recorded only after the boxes have loaded.
        _currentlyAASelectedListViewKey = tag.key

    End Sub
    ''' <summary>
    ''' Fills the eight alert and alarm boxes for one base type in one section. Each global row for
    ''' that base type has a calc_type from 1 to 8 that picks its box. The matching asset row in
    ''' _tabsDataSet.Tables(0) supplies the shown value, and both rows go into the box's
    ''' UserAATextBoxTag. Rows with any other calc_type are skipped.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_eu_name As String, ByVal belmemex_as_sect_id As String)
        Dim row_asset_list_global As DataRow
        Dim row_asset_list_asset As DataRow()
        Dim row_asset_list_asset_last As DataRow
        ClearAATextBoxes()
        ' _inTextBoxSetup is True only while this method sets box values and is lowered once the
        ' loop ends.
        _inTextBoxSetup = True
        Dim rows_global = _globalAADataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" + belmemex_mloc_base_type_id + "' and belmemex_as_sect_id = '" + belmemex_as_sect_id + "'")
        For Each row_asset_list_global In rows_global
            Dim aa_tag As New UserAATextBoxTag
            ' Asset rows are matched on location id, section and calc type. When several match,
            ' the first is used; with none, the box is blanked and RowAsset is Nothing.
            row_asset_list_asset = _tabsDataSet.Tables(0).Select("belmemex_mloc_id = '" & row_asset_list_global.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & row_asset_list_global.Item("calc_type") & "'")
            If row_asset_list_asset.Length > 0 Then
                row_asset_list_asset_last = row_asset_list_asset(0)
            Else
                row_asset_list_asset_last = Nothing
            End If

            ' For example, a global row with calc_type "5" whose asset row has value 120 puts 120
            ' in TextBoxAlarmAbove5 and the unit name in LabelEu5. The percent types 3, 4, 7 and 8
            ' set no unit label.
            Select Case (row_asset_list_global.Item("calc_type").ToString())

                Case "1"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlertAbove1.Text = ""
                    Else
                        TextBoxAlertAbove1.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlertAbove1.Tag = aa_tag
                    ' belmemex_eu_name is a String, so this test against DBNull.Value is never
                    ' true. The label always receives the passed name, which
                    ' addTestPointsToListView has already turned into "" when null.
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If
                Case "2"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlertBelow2.Text = ""
                    Else
                        TextBoxAlertBelow2.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlertBelow2.Tag = aa_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If
                Case "3"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlertAbovePercent3.Text = ""
                    Else
                        TextBoxAlertAbovePercent3.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlertAbovePercent3.Tag = aa_tag
                Case "4"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlertBelowPercent4.Text = ""
                    Else
                        TextBoxAlertBelowPercent4.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlertBelowPercent4.Tag = aa_tag
                Case "5"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlarmAbove5.Text = ""
                    Else
                        TextBoxAlarmAbove5.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlarmAbove5.Tag = aa_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If
                Case "6"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlarmBelow6.Text = ""
                    Else
                        TextBoxAlarmBelow6.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlarmBelow6.Tag = aa_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If
                Case "7"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlarmAbovePercent7.Text = ""
                    Else
                        TextBoxAlarmAbovePercent7.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlarmAbovePercent7.Tag = aa_tag
                Case "8"
                    If row_asset_list_asset_last Is Nothing Then
                        TextBoxAlarmBelowPercent8.Text = ""
                    Else
                        TextBoxAlarmBelowPercent8.Text = row_asset_list_asset_last.Item("value")
                    End If
                    aa_tag.RowGlobal = row_asset_list_global
                    aa_tag.RowAsset = row_asset_list_asset_last
                    TextBoxAlarmBelowPercent8.Tag = aa_tag

            End Select
        Next
        _inTextBoxSetup = False

    End Sub

    ''' <summary>
    ''' Rebuilds the tree's context menu from the user's rights; clearing first keeps repeated calls
    ''' from stacking duplicate entries. Add, Edit and Remove Model need _manageModelRight, Create
    ''' Asset needs _createAssetRight, and each caption passes through MultiLang.Translate.
    ''' </summary>
    Private Sub SetTreeRightClickMenu()

        Me.contextMenu1.MenuItems.Clear()


        If _manageModelRight = True Then
            'Add Populate only when user has edit rights.
            Dim new_menuItem As MenuItem

            new_menuItem = New MenuItem(MultiLang.Translate("Add Model"))
            AddHandler new_menuItem.Click, AddressOf showAddModel_Click
            Me.contextMenu1.MenuItems.Add(new_menuItem)
            new_menuItem = New MenuItem(MultiLang.Translate("Edit Model"))
            AddHandler new_menuItem.Click, AddressOf showEditModel_Click
            Me.contextMenu1.MenuItems.Add(new_menuItem)
            new_menuItem = New MenuItem(MultiLang.Translate("Remove Model"))
            AddHandler new_menuItem.Click, AddressOf showRemoveModel_Click
            Me.contextMenu1.MenuItems.Add(new_menuItem)
        End If

        If _createAssetRight = True Then
            'insert create Asset only when user has create rights.

            Dim new_menuItem As MenuItem

            new_menuItem = New MenuItem(MultiLang.Translate("Create Asset"))
            AddHandler new_menuItem.Click, AddressOf showCreateAsset_Click
            Me.contextMenu1.MenuItems.Add(new_menuItem)

        End If

    End Sub

    ''' <summary>
    ''' Keeps a single Add Model window through clsFormRef.FormAddModel: a second click brings the
    ''' open one forward instead of creating another.
    ''' </summary>
    Private Sub showAddModel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If (clsFormRef.FormAddModel IsNot Nothing) Then
            'check if form already exists.
            clsFormRef.FormAddModel.BringToFront()
            Return
        End If

        Try
            Dim myForm As FormAddModel
            Dim refObjs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(Me.UI)
            myForm = New FormAddModel(refObjs)
            ' The reference is registered before initialization, so a failure in the steps below
            ' can be undone in the Catch.
            clsFormRef.FormAddModel = myForm
            myForm.setParentRef = Me
            ' The current class and type are passed in only when _isSelected is True; otherwise
            ' the form starts without a preset.
            If _isSelected = True Then
                myForm.setActive(_belmemexASClassID, _belmemexASTypeID)
            End If
            myForm.formInitialize()
            myForm.Show(False)
        Catch ex As Exception
            ' On any failure the reference is cleared so the next click tries again; the exception
            ' itself is not reported.
            clsFormRef.FormAddModel = Nothing
        End Try




    End Sub

End Class
End Namespace
