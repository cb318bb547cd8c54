Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits BelmemexForm


#Region "Event Methods"

    Private Function WatchList_Create() As Boolean
        Try
            ' With no node selected, the first root node is selected and kept as _myListTreeNode,
            ' so the Catch block below has a node to expand.
            If TreeViewLeft.SelectedNode Is Nothing Then
                TreeViewLeft.SelectedNode = TreeViewLeft.Nodes.Item(0)
                _myListTreeNode = TreeViewLeft.SelectedNode
            End If

            Dim sCode As String = ""
            ' The site code depends on the active selection: an asset uses ActiveAsset's segment
            ' site, a site its own code, and a segment its segment site. Any other node type
            ' leaves sCode as an empty string.
            Select Case UI.activeSelection.nodeType.ToString
                Case "asset"
                    sCode = ActiveAsset.asset_segmentsite
                Case "site"
                    sCode = UI.activeSelection.site.site_code
                Case "segment"
                    sCode = UI.activeSelection.segment.segment_site
            End Select

            ' Only a Nothing value stops creation here, and Exit Function then returns False.
            If sCode Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a site then add a WatchList."))
                Exit Function
            End If

            ' Pending item changes are offered for saving first. If the user declines, the
            ' summary-not-saved handling runs only when the summary was also edited.
            If _selectedWLItemsAdded Or _isWLItemsChanged Then
                If Prompt_performSaveWatchListBeforeChange() Then
                    WatchList_DB_UpdateListItems()
                Else
                    If _isWLSummaryDefChanged Then WatchList_SummaryChangeNotSaved()
                End If
            End If

            Dim fwlt As New FormWatchListTemplate
            clsFormRef.FormWatchListTemplate = fwlt
            fwlt.setUiRef(UI)
            With fwlt
                .setFormType = FormWatchListTemplate.selectedFormTypes.Add
                .formInitialize(Me)
                If .ShowDialog() = DialogResult.OK Then
                    ' The False argument adds a new list, while copy passes True. Focus and the
                    ' selection of _newlyAddedWLNode happen whether or not the add succeeded.
                    If WatchList_DB_AddList(False) Then
                        formInitialize(True, False)
                    End If
                    TreeViewLeft.Focus()
                    TreeViewLeft.SelectedNode = _newlyAddedWLNode
                    _newWatchListName = ""
                End If
            End With
            Return True
        Catch ex As Exception
            ' Any error expands the My List node and reports failure.
            _myListTreeNode.Expand()
            Return False
        End Try
    End Function

    Private Function WatchList_Edit() As Boolean
        Try
            Dim tag As WatchListTreeViewTag = TreeViewLeft.SelectedNode.Tag
            If tag.treetype = selectedTreeItemTypes.MyList Then
                ' Editing needs the first row of the loaded list to carry the active agent's uuid.
                ' If the dataset has no rows, the lookup throws and the Catch block handles it.
                If _selectedWatchListDS.Tables.Item(0).Rows.Item(0).Item("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid Then
                    Dim fwlt As New FormWatchListTemplate
                    clsFormRef.FormWatchListTemplate = fwlt
                    fwlt.setUiRef(UI)
                    With fwlt
                        .setFormType = FormWatchListTemplate.selectedFormTypes.Edit
                        .setName = _tmpName
                        .setDescription = _tmpDescription
                        .setIsShared = _tmpIsShared
                        .setDateCreated = _wlDateCreated
                        .setCreator = _wlCreatorName
                        .setSiteName = _wlSiteName
                        .setsitecode = _wlSiteCode
                        ' The dialog opens pre-filled with the cached name, description, shared
                        ' flag, creation date, creator and site of the selected list.
                        .formInitialize(Me)
                        If .ShowDialog() = DialogResult.OK Then
                            If WatchList_DB_EditList() Then
                                ' Only after a successful database edit are the tree text and the
                                ' summary-changed state updated.
                                WatchList_SummaryInformationUpdated()
                                TreeViewLeft.Focus()
                            End If
                        End If
                    End With
                End If
            Else
                MessageBox.Show(MultiLang.TranslateFormat("Please select a WatchList from Your List.{0}You cannot edit a Watchlist that is not your own.", Environment.NewLine), MultiLang.Translate("Shared WatchList"))
            End If
            Return True
        Catch ex As Exception
            _myListTreeNode.Expand()
        End Try
    End Function

    ''' <summary>
    ''' Renames the selected tree node to _tmpName, marks the summary as changed and flags the list
    ''' as changed. Errors are swallowed.
    ''' </summary>
    Private Sub WatchList_SummaryInformationUpdated()
        Try
            TreeViewLeft.SelectedNode.Text = _tmpName
            _isWLSummaryDefChanged = True
            listChanged(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Function WatchList_Remove() As Boolean
        Try
            Dim tag As WatchListTreeViewTag = TreeViewLeft.SelectedNode.Tag
            If tag.treetype = selectedTreeItemTypes.MyList Then
                If _selectedWatchListDS.Tables.Item(0).Rows.Item(0).Item("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid Then
                    ' A failed removal returns False and leaves the tree selection untouched. A
                    ' successful one rebuilds the tree before a node is reselected.
                    If WatchList_DB_RemoveList() Then formInitialize(True, False) Else Exit Function

                    Try
                        TreeViewLeft.Focus()
                        If Not _firstWLNode Is Nothing Then
                            ' Counts the lists the active agent still owns in the cached list
                            ' table. The first list node is chosen only if at least one remains;
                            ' otherwise the My List node is chosen.
                            Dim rowsList As DataRow() = _watchListsListDS.Tables("q_belmemex_watch_list_list").[Select]("belmemex_agent_uuid = '" & UI.activeselection.agent.agent_uuid & "'")
                            If rowsList.Length > 0 Then
                                TreeViewLeft.SelectedNode = _firstWLNode
                            Else
                                TreeViewLeft.SelectedNode = _myListTreeNode
                            End If
                        Else
                            TreeViewLeft.SelectedNode = _myListTreeNode
                        End If
                    Catch ex As Exception
                        ' Any error while reselecting falls back to the My List node.
                        TreeViewLeft.SelectedNode = _myListTreeNode
                    End Try
                Else
                    MessageBox.Show(UI.activeSelection.agent.agent_name & MultiLang.Translate(" is not authorized to Delete a WatchList."), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Function
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please Select a WatchList to delete."))
                TreeViewLeft.SelectedNode = _myListTreeNode
                Exit Function
            End If
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Function WatchList_copy() As Boolean
        Try
            Dim tag As WatchListTreeViewTag = TreeViewLeft.SelectedNode.Tag
            ' Copy accepts the user's own lists and other users' lists, unlike edit and remove.
            If tag.treetype = selectedTreeItemTypes.MyList Or tag.treetype = selectedTreeItemTypes.OtherList Then
                If _selectedWLItemsAdded Or _isWLItemsChanged Then
                    If Prompt_performSaveWatchListBeforeChange() Then
                        WatchList_DB_UpdateListItems()
                    Else
                        If _isWLSummaryDefChanged Then WatchList_SummaryChangeNotSaved()
                    End If
                End If
                Dim fwlt As New FormWatchListTemplate
                clsFormRef.FormWatchListTemplate = fwlt
                fwlt.setUiRef(UI)
                With fwlt
                    .setFormType = FormWatchListTemplate.selectedFormTypes.Copy
                    .setName = _tmpName
                    .setDateCreated = _wlDateCreated
                    .setDescription = _tmpDescription
                    .setIsShared = _tmpIsShared
                    .setCreator = _wlCreatorName
                    .setSiteName = _wlSiteName
                    .setsitecode = _wlSiteCode
                    .formInitialize(Me)
                    .ShowDialog()
                    ' The result is read from the form's DialogResult after ShowDialog; a cancel
                    ' returns False before the tree is touched.
                    If .DialogResult = DialogResult.OK Then
                        ' True tells the add helper that the new list is a copy of the selected
                        ' one.
                        If WatchList_DB_AddList(True) Then
                            formInitialize(True, False)
                        End If
                    Else
                        Return False
                    End If

                    TreeViewLeft.Focus()
                    TreeViewLeft.SelectedNode = _newlyAddedWLNode
                    _newWatchListName = ""
                End With

            Else
                MessageBox.Show(MultiLang.Translate("Please Select a WatchList to copy."))
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Does work only when the node being left is one of the user's own lists. _isFPlistChanging
    ''' stays True until TreeviewAfterItemSelected clears it.
    ''' </summary>
    Private Sub TreeviewBeforeItemSelected()
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.MyList Then
                _isFPlistChanging = True
                If _selectedWLItemsAdded Then listChanged(True)
                If _isWLItemsChanged Then
                    If Prompt_performSaveWatchListBeforeChange() Then
                        WatchList_DB_UpdateListItems()
                    Else
                        If _isWLSummaryDefChanged Then WatchList_SummaryChangeNotSaved()
                    End If
                End If

                ' Unbinding the sheet and clearing the cached "item" table means the next list
                ' loads into an empty grid. The table is cleared only when it exists.
                _sheetView.DataSource = Nothing
                _sheetView.Rows.Count = 0
                If Not _selectedWatchlistItemsDS.Tables.Item("item") Is Nothing Then _selectedWatchlistItemsDS.Tables.Item("item").Rows.Clear()
            End If
        Catch ex As Exception
        End Try
        ' The default cursor is restored outside the Try block, so it is reset even after an
        ' error.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Items are loaded only when the new node passes verification. The summary, buttons, caption
    ''' and change flag are refreshed for every node.
    ''' </summary>
    Private Sub TreeviewAfterItemSelected()
        Try
            Cursor = Cursors.WaitCursor
            _sheetView.DataSource = Nothing
            _sheetView.Rows.Count = 0
            _selectedWLTreeViewTag = TreeViewLeft.SelectedNode.Tag
            If TreeView_VerifyNodeSelection() Then
                buildDsWatchListItems()
            End If
            getRTFSummaryForList(rtfSummary, Nothing)
            fpList.Select()
            TreeSelectionChanged_UpdateButtons()
            listChanged(False)
            setFormCaption()
        Catch ex As Exception
            ' Load errors are shown to the user rather than swallowed.
            MessageBox.Show(MultiLang.Translate("Unable to load the selected WatchList.") & Environment.NewLine & ex.Message, MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Cleared after the Try block, so the flag set in TreeviewBeforeItemSelected is reset even
        ' when loading fails.
        _isFPlistChanging = False
        Cursor = Cursors.Default
    End Sub

    Private Sub TreeSelectionChanged_UpdateButtons()
        Try
            btnAddList.Enabled = True
            ' Remove is offered only for the user's own lists, and Update stays off until the list
            ' changes again.
            If _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.MyList Then
                btnRemoveList.Enabled = True
            Else
                btnRemoveList.Enabled = False
            End If
            btnUpdateList.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    Private Function TreeView_VerifyNodeSelection() As Boolean
        Try
            ' A list node returns True. If it has no data row, its tag is downgraded to Invalid,
            ' which gives the plain caption and disables Remove.
            If _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.MyList _
                    Or _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.OtherList Then
                If _selectedWLTreeViewTag.row Is Nothing Then
                    _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.Invalid
                End If
            Else
                ' Any non-list node clears every cached list field, so later edits or copies
                ' cannot reuse the previous list's values. It then returns False, so no items are
                ' loaded.
                _wlIsShared = False
                _wlCreatorName = ""
                _wlDateCreated = ""
                _wlDescription = ""
                _wlName = ""
                _wlSiteCode = ""
                _wlSiteName = ""
                _tmpDescription = ""
                _tmpIsShared = False
                _tmpName = ""
                Cursor = Cursors.Default
                If _selectedWLTreeViewTag.row Is Nothing Then
                    TreeViewLeft.Focus()
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Sub setFormCaption()
        Try
            Dim s As String = MultiLang.Translate("Watch List | ")
            ' The caption follows the node's depth. For example, a list under site B under name A
            ' reads "Watch List | A | B | C", a site node shows its parent and its own text, and a
            ' name node shows only itself.
            Select Case _selectedWLTreeViewTag.treetype
                Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                    s = s & TreeViewLeft.SelectedNode.Parent.Parent.Text & " | " & _
                        TreeViewLeft.SelectedNode.Parent.Text & " | " & TreeViewLeft.SelectedNode.Text

                Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite
                    s = s & TreeViewLeft.SelectedNode.Parent.Text & " | " & TreeViewLeft.SelectedNode.Text

                Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName
                    s = s & TreeViewLeft.SelectedNode.Text

                Case Else
                    ' Invalid or unknown node types get the plain translated title. If building
                    ' the caption throws, the previous caption stays.
                    s = MultiLang.Translate("Watch List")
            End Select
            Me.Text = s
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
