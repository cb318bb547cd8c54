' Builds and drives the template manager's left tree, where each asset type is a folder node and
' its user-defined alert/alarm templates are its children. init resets the form's flags, works out
' the site code from the active selection, and attaches the limit-textbox handlers once. It then
' resets the asset list columns and calls loadTreeAssetTypes, which fills the tree and picks a
' starting node through setInitialDisplayTemplate. Selecting a template node raises AfterSelect,
' which loads that template's fault-zone text, location descriptions and alert/alarm data into
' shared form fields and tabs. Name edits write back into the DataRow held in the textbox Tag and
' set _AADataSetUpdated.
Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
'''   Partial Class FormManageTemplates
''' </summary>
''' <remarks></remarks>

Partial Public Class FormManageTemplates
    Inherits BelmemexForm

#Region "Methods"

    ''' <summary>
    ''' Stops repeated init calls from adding the KeyPress and LostFocus handlers again, since each
    ''' extra AddHandler would make every handler run once more per event.
    ''' </summary>
    Private _limitHandlersAdded As Boolean = False

    ''' <summary>
    '''   Inits this instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub init()
        ' Transient editing flags are cleared so a re-run of init does not inherit state from an
        ' earlier template.
        _inTextBoxSetup = False
        _inMinMaxCheck = False
        _isSelected = False
        _charting = Me.UI.getComponentRef("Charting")
        ' Only site, asset and segment selections set _siteCode; any other node type leaves
        ' whatever value it already held.
        Select Case UI.activeselection.nodeType.ToString
            Case "site"
                _siteCode = UI.activeSelection.site.site_code
            Case "asset"
                _siteCode = ActiveAsset.asset_segmentsite
            Case "segment"
                _siteCode = UI.activeSelection.segment.segment_site
        End Select
        ' In read-only mode the fourth toolbar button (index 3) is hidden; disableUserInput later
        ' also locks the editors for each loaded template.
        If UI.getAppMode = AppMode.readOnly Then
            Me.ToolBar1.Buttons(3).Visible = False
        End If


        _agentUUID = UI.activeSelection.agent.agent_uuid
        _agentOrgSite = UI.activeSelection.agent.agent_org_site
        loadNavigationImageList()

        If Not _limitHandlersAdded Then
        'Add keypress handlers for alert/alarm textboxes
        AddHandler TextBoxAlertAbove1.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlertBelow2.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlertAbovePercent3.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlertBelowPercent4.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlarmAbove5.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlarmBelow6.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlarmAbovePercent7.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBoxAlarmBelowPercent8.KeyPress, AddressOf TextBox_KeyPress

        AddHandler TextBoxAlertAbove1.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlertBelow2.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlertAbovePercent3.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlertBelowPercent4.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlarmAbove5.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlarmBelow6.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlarmAbovePercent7.LostFocus, AddressOf TextBox_LostFocus
        AddHandler TextBoxAlarmBelowPercent8.LostFocus, AddressOf TextBox_LostFocus
            _limitHandlersAdded = True
        End If

        ' Clear removes both items and columns, so adding the two columns here does not duplicate
        ' them on a second init.
        lvAssetList.Clear()
        lvAssetList.Columns.Add(MultiLang.Translate("Asset Name"), 500, System.Windows.Forms.HorizontalAlignment.Left)
        lvAssetList.Columns.Add(MultiLang.Translate("Site"), 600, System.Windows.Forms.HorizontalAlignment.Left)

        Try
            Cursor.Current = Cursors.WaitCursor
            loadTreeAssetTypes()
            Cursor.Current = Cursors.AppStarting
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to load the Tree – Press ""Ctrl C"" to Copy this Text to Clipboard"), MultiLang.Translate("Load Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the first tree node to show: any node with a matching external template id, else the
    ''' first template under an asset type matching the external type, else the first template
    ''' overall when no request exists, else the AC induction motor folder.
    ''' </summary>
    Private Sub setInitialDisplayTemplate()
        Dim ns As TreeNode = Nothing
        Dim t As TreeViewTag
        Dim retnode As TreeNode
        Dim foundit As Boolean
        Dim rootNode As TreeNode = Nothing

        foundit = False
        For Each ns In TreeViewLeft.Nodes
            ' The comparison ignores case; if several roots carry this text, the last one wins.
            If ns.Text.ToLower = "ac induction motor" Then rootNode = ns
            If foundit = False Then
                If _externalTemplateID = "" And _externalAssetType = "" Then
                    'no incoming template selection request, so keep root node of ac induction motor as settings in case we cannot find better node to display
                    retnode = ns
                    foundit = True
                ElseIf _externalTemplateID <> "" Then
                    'incoming template, used external template id to find best node
                    retnode = ns
                    foundit = True
                Else
                    t = CType(ns.Tag, TreeViewTag)
                    If _
                            t.row.Item("belmemex_as_type_id") = _
                            _externalAssetType Then
                        retnode = ns
                        foundit = True
                    End If
                End If
            End If
            For Each n As TreeNode In ns.Nodes
                ' With no incoming request, the first child of the first folder that has children
                ' is selected and the search stops.
                If _externalTemplateID = "" And _externalAssetType = "" Then
                    TreeViewLeft.SelectedNode = n
                    Exit Sub
                End If
                If _externalTemplateID = "" Then
                    'look only for node with appropriate class
                    t = CType(ns.Tag, TreeViewTag)
                    If t.row.Item("belmemex_as_type_id") = _externalAssetType Then
                        TreeViewLeft.SelectedNode = n
                        Exit Sub
                    End If
                Else
                    ' A template id request compares each child's own user_g_aa_id, so it can
                    ' match a template under any folder.
                    t = CType(n.Tag, TreeViewTag)
                    If t.row.Item("user_g_aa_id") = _externalTemplateID Then
                        TreeViewLeft.SelectedNode = n
                        Exit Sub
                    End If
                End If
            Next
        Next
        ' Reached only when no child matched; if no folder has the motor text, the selection is
        ' left as it was.
        If rootNode IsNot Nothing Then
            TreeViewLeft.SelectedNode = rootNode
        End If
    End Sub
    ''' <summary>
    '''   Loads the tree asset types.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub loadTreeAssetTypes()
        ' Stays False until AfterSelect runs for the node picked at the end of this method.
        _isSelected = False
        TreeViewLeft.Nodes.Clear()
        Try
            Dim ds As DataSet = PdO.getBelmeMexAssetTypesList()

            Change_Refresh_Selection()


            ' Each asset type row becomes a root folder node; its tag keeps the whole dataset and
            ' the row so AfterSelect can read it later.
            For Each r As DataRow In ds.Tables("asset_type_list").Rows
                Dim n As New TreeNode(r("name"))
                Dim t As New TreeViewTag
                Dim r2 As DataRow
                t.ds = ds
                t.row = r
                t.type = "folder"
                t.belmemex_as_class_id = CStr(r("belmemex_as_class_id"))
                n.Tag = t

                n.ImageIndex = 0
                n.SelectedImageIndex = 1

                TreeViewLeft.Nodes.Add(n)


                ' One query per asset type, keyed by the type's database site, id and type code,
                ' returns that type's templates.
                Dim ds2 As DataSet = _
                    PdO.getUserAAByAsTypeList(r("as_db_site"), r("as_db_id"), r("as_type_code"))

                ' If the template table is absent, the folder is added without children.
                If ds2.Tables("q_belmemex_aa_user_by_as_type_list") Is Nothing Then
                Else

                    For Each r2 In ds2.Tables("q_belmemex_aa_user_by_as_type_list").Rows
                        ' Rows not flagged user_defined are skipped, so only user templates appear
                        ' under a folder.
                        If r2("user_defined") = True Then
                            Dim n2 As New TreeNode(r2("tmp_name"))
                            Dim t2 As New TreeViewTag
                            t2.ds = ds2
                            t2.row = r2
                            t2.type = "template"
                            ' Templates take the class ID of their asset type, and AfterSelect
                            ' copies it into _belmemexASClassID.
                            t2.belmemex_as_class_id = CStr(r("belmemex_as_class_id"))
                            n2.Tag = t2

                            n2.ImageIndex = 2
                            n2.SelectedImageIndex = 2

                            n.Nodes.Add(n2)
                        End If
                    Next
                End If
            Next

            ' Nodes are expanded before selection so the node chosen next is visible.
            TreeViewLeft.ExpandAll()

            ' Setting SelectedNode in here raises AfterSelect, which loads the chosen template's
            ' data.
            setInitialDisplayTemplate()

        Catch ex As Exception
            ' Any failure ends the build early, leaving the nodes added so far in the tree.
            MessageBox.Show(MultiLang.Translate("Unable to load the tree"), MultiLang.Translate("Manage Templates"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Tree View and Tab Control Events"
    ''' <summary>
    ''' Load grid on Select
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TabControl2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl2.SelectedIndexChanged
        ' The asset list is refreshed for the last loaded template id whenever the assets tab is
        ' shown; AfterSelect also refreshes it when the tab is already open.
        If TabControl2.SelectedTab.Name = "tpAssets" Then
            setAssetList(_belmemexGAAID, False)

        End If
    End Sub

    ''' <summary>
    '''   Handles the AfterSelect event of the TreeView1 control.
    ''' </summary>
    ''' <param name="sender"> The source of the event.</param>
    ''' <param name="e"> The <see cref="TreeViewEventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub TreeViewLeft_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewLeft.AfterSelect
        ' sender.SelectedNode is a late-bound call on an Object, resolved at run time to the
        ' TreeView's selected node.
        Dim selectedNodeTag As TreeViewTag = CType(sender.SelectedNode.Tag, TreeViewTag)
        Dim r As DataRow = selectedNodeTag.row
        Dim gaaid As String

        _treeViewSelectedNodeTag = selectedNodeTag
        Change_Refresh_Selection()
        ' Both datasets are cleared first so a folder selection leaves no template data behind.
        _tabsDataSet = Nothing
        _userAADataSet = Nothing
        _belmemexASClassID = selectedNodeTag.belmemex_as_class_id
        ' Folder and template rows both carry belmemex_as_type_id, so this read works for either
        ' node kind.
        _belmemexASTypeID = r("belmemex_as_type_id")
        _isSelected = True
        ' Folder rows come from the asset_type_list table; for them nothing beyond the ids above
        ' is loaded.
        If r.Table.TableName = "asset_type_list" Then
        Else
            Me.Cursor = Cursors.WaitCursor
            Try
                _tabsDataSet = New DataSet                      'before we load it
                _userAADataSet = New DataSet
                _dsFZText = New DataSet
                _dsFZList = New DataSet
                _dsMlocDesc = New DataSet
                _dsMlocList = New DataSet
                _dsMlocDescDef = New DataSet
                _dsFZTextDef = New DataSet

                gaaid = r("user_g_aa_id")
                _dsFZText = PdO.getUserFaultzoneText(gaaid, , _dsFZTextDef)
                _dsMlocDesc = PdO.getUserMlocBaseTypeDescList(gaaid, , _dsMlocDescDef)
                _dsFZList = PdO.getBelmeMexFaultZoneList(_belmemexASTypeID)
                _dsMlocList = PdO.getBelmemexMlocBaseTypeList(_belmemexASTypeID)
                LoadFZTextTab()
                LoadMlocDescTab()

                Dim ds As DataSet                               'May contain Current and Default
                ' A request dataset with a single row holding the template id is built for the
                ' GetUserAAByTmpID call.
                ds = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
                Dim dr As DataRow
                dr = ds.Tables("GetUserAAByTmpID").NewRow
                dr("user_g_aa_id") = r("user_g_aa_id")
                ds.Tables("GetUserAAByTmpID").Rows.Add(dr)

                _userAADataSet = PdO.getUserAAByTmpID(ds)

                If UI.getAppMode() = AppMode.readOnly Then
                    disableUserInput(True)
                Else
                    disableUserInput(False)
                End If

                ' The template's tab data is an inner dataset taken from the data_value column; if
                ' it lacks the User_AA_Mlocs table, the default empty layout is used instead.
                _tabsDataSet = General.GetInnerDataSet(_userAADataSet, "data_value")

                If _tabsDataSet.Tables("User_AA_Mlocs") Is Nothing Then
                    _tabsDataSet = BelmemexDataset.GetUserInnerAADataset
                End If

                ' Dirty flags are reset after loading so the load itself is not counted as an
                ' unsaved edit.
                _AADataSetUpdated = False
                _dsFZUpdated = False
                _dsMlocDescUpdated = False
                _globalAATemplateDS = New DataSet
                _globalAATemplateDS = PdO.getGlobalAATemplate(r("belmemex_as_type_id"))

                ' Each guard below leaves early when there is no first row to show; the header
                ' boxes and _belmemexGAAID then keep the previous template's values.
                If _tabsDataSet Is Nothing Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If _tabsDataSet.Tables.Count < 1 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If _tabsDataSet.Tables(0).Rows Is Nothing Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If _tabsDataSet.Tables(0).Rows.Count < 1 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                TextBoxCreatedBy.Text = CStr(r("agent_name"))
                ' The three header boxes share the first row of _userAADataSet as their Tag; the
                ' template name handlers write edits into that row.
                TextBoxCreatedBy.Tag = _userAADataSet.Tables(0).Rows(0)
                TextBoxDateCreated.Text = _
                    BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CType(r("date_created"), Date))
                TextBoxDateCreated.Tag = _userAADataSet.Tables(0).Rows(0)
                TextBoxTemplateName.Text = r("tmp_name")
                TextBoxTemplateName.Tag = _userAADataSet.Tables(0).Rows(0)
                _belmemexGAAID = CStr(r("user_g_aa_id"))

                ' loadMotorSelectionTabs runs only after _belmemexGAAID is set, and the asset list
                ' refresh just after it uses that id.
                loadMotorSelectionTabs(r)

                If TabControl2.SelectedTab.Name = "tpAssets" Then
                    setAssetList(_belmemexGAAID, False)
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Error getting Alert Alarm data from database."), MultiLang.Translate("Manage Templates"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Passing True makes the editors read-only and disables the save-related toolbar and buttons;
    ''' False reverses it.
    ''' </summary>
    Private Sub disableUserInput(edit As Boolean)
        rtbFZDesc.ReadOnly = edit
        rtbFZCaution.ReadOnly = edit
        rtbFZSevere.ReadOnly = edit
        rtbMlocDesc.ReadOnly = edit

        TextBoxAlertBelow2.ReadOnly = edit
        TextBoxAlertAbove1.ReadOnly = edit
        TextBoxAlertBelowPercent4.ReadOnly = edit
        TextBoxAlertAbovePercent3.ReadOnly = edit
        TextBoxAlarmBelow6.ReadOnly = edit
        TextBoxAlarmAbove5.ReadOnly = edit
        TextBoxAlarmBelowPercent8.ReadOnly = edit
        TextBoxAlarmAbovePercent7.ReadOnly = edit

        ToolBarButton1.Enabled = Not edit
        ToolBarButton2.Enabled = Not edit
        ToolBarButton4.Enabled = Not edit

        ButtonAssign.Enabled = Not edit
        ButtonOk.Enabled = Not edit
    End Sub
    ''' <summary>
    '''   Handles the KeyPress event of the tbTemplateName control.
    ''' </summary>
    ''' <param name="sender"> The source of the event.</param>
    ''' <param name="e"> The <see cref="KeyPressEventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub TextBoxTemplateName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _
        TextBoxTemplateName.KeyPress
        ' With no Tag, no template is loaded, so every keystroke is swallowed and the box cannot
        ' be typed into.
        If sender.tag Is Nothing Then
            e.Handled = True
            Exit Sub
        End If

        ' Enter (character code 13) commits the current text to the row and marks the template as
        ' changed.
        If Asc(e.KeyChar()) = 13 Then
            Dim r As DataRow
            r = CType(sender.tag, DataRow)
            r("tmp_name") = sender.text
            _AADataSetUpdated = True
        End If
    End Sub

    ''' <summary>
    '''   TextBoxTemplateName LostFocus - Persists change if different
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBoxTemplateName_LostFocus(sender As Object, e As EventArgs) Handles TextBoxTemplateName.LostFocus
        If sender.tag Is Nothing Then
            Exit Sub
        End If
        Dim r As DataRow
        r = CType(sender.tag, DataRow)
        ' Comparing first avoids flagging an unchanged name; e.g. leaving "Pump A" as "Pump A"
        ' sets no flag.
        If r("tmp_name") = sender.Text Then Exit Sub
        r("tmp_name") = sender.Text
        _AADataSetUpdated = True
    End Sub

#End Region

#Region "Button Clicks"

    ''' <summary>
    '''   Handles the Click event of the ButtonAssign control.
    ''' </summary>
    ''' <param name="sender"> The source of the event.</param>
    ''' <param name="e"> The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub ButtonAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        ButtonAssign.Click
        'save top toolbar fields 
        applyTheChanges()
    End Sub

#End Region


End Class
End Namespace
