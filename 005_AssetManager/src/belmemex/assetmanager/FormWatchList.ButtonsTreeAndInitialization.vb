' Handles the watch-list form's spreadsheet list, buttons, left tree view and start-up loading.
' Every edit button first calls checkRights to refresh _createWLRight, then either runs the
' watch-list action or shows the same translated not-authorized message. Selection changes in the
' sheet keep the order label, order controls and selected count in step. formInitialize resets the
' sheet, loads icons, fetches watch lists, drops those the agent may not see and builds the tree;
' it fetches the agent's site list first because the purge step filters against it. While
' formInitialize holds the wait cursor, tree selections are suppressed.
Imports belmemex.util
Imports ZenroLin.tableDefinitions
Imports FarPoint.Win.Spread
Imports belmemex.win
Imports FarPoint.Win.Spread.CellType
Imports System.IO



Namespace belmemex.assetmanager


    Partial Public Class FormWatchList
        Inherits BelmemexForm

#Region "FpList Methods"

        '''' <summary>
        '''' Get the Selected Items Index, zero based
        '''' </summary>
        '''' <returns>ArrayList of Rows in Current Sheet View, zero based</returns>
        '''' <remarks></remarks>
        Private Function getFpListSelectedItemsCurrentRows() As ArrayList
            Try
                If _sheetView.SelectionCount = 0 Then
                    Return Nothing
                End If

                Dim cs() As FarPoint.Win.Spread.Model.CellRange
                Dim rngRows As Short
                Dim rangeIndex As Short
                Dim currentRow As Short
                Dim selectedRows As ArrayList

                cs = _sheetView.GetSelections
                selectedRows = New ArrayList

                'add all the rows in each of the CellRange objects to the selectedRows array
                'unfortunately, a list view does not follow the MS Access convention of 1 + _sheetView Index
                'so everything here is zero based
                For rangeIndex = 0 To cs.GetUpperBound(0)
                    currentRow = cs(rangeIndex).Row
                    ' Each range is expanded into its individual rows, e.g. a range with Row 4 and
                    ' RowCount 3 adds 4, 5 and 6. Overlapping ranges add the same row more than
                    ' once, and the Short counters make a row past 32767 throw, which returns
                    ' Nothing.
                    For rngRows = 0 To cs(rangeIndex).RowCount - 1
                        selectedRows.Add(currentRow)
                        currentRow = currentRow + 1
                    Next
                Next

                Return selectedRows
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Refreshes the watch-list selection first, then the order label and the selected count;
        ''' exceptions are swallowed so a failure leaves later steps unrun without notice.
        ''' </summary>
        Private Sub fpList_SelectionChanged(sender As Object, e As FarPoint.Win.Spread.SelectionChangedEventArgs)
            Try

                WatchList_SelectionChanged()
                updateAssetOrderTextBasedOnSelectedAsset()
                UpdateSelectedAssetCount()

                ' The site condition view is only refreshed when a SiteCondition form reference
                ' exists.
                If Not clsFormRef.SiteCondition Is Nothing Then
                    _assetInterface.siteCondition(False)
                End If

            Catch ex As Exception
            End Try
        End Sub

        Private Sub fpList_SelectionChanging(sender As Object, e As FarPoint.Win.Spread.SelectionChangingEventArgs)
        End Sub

        Private Sub fpList_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        End Sub

        Private Sub fpList_DragEnter(sender As Object, e As DragEventArgs)
        End Sub

        Private Sub fpList_DragOver(sender As Object, e As DragEventArgs)
        End Sub

        Private Sub fpList_DragLeave(sender As Object, e As EventArgs)
        End Sub

        Private Sub fpList_DragFillBlock(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.DragFillBlockEventArgs)
        End Sub

        Private Sub fpList_DragDropBlock(ByVal sender As System.Object, e As DragDropBlockEventArgs) Handles fpList.DragDropBlock
        End Sub

        Private Sub fpList_RowDragMove(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.DragMoveEventArgs)
        End Sub

        ''' <summary>
        ''' The order label is refreshed before the data source is reordered to match the rows as
        ''' they now stand on the active sheet.
        ''' </summary>
        Private Sub fpList_RowDragMoveCompleted(ByVal sender As System.Object, e As DragMoveCompletedEventArgs)
            updateAssetOrderTextBasedOnSelectedAsset()
            reorderCurrentWatchListDataSourceBasedOnActiveSheet()
        End Sub

        ''' <summary>
        ''' Order editing is only enabled for exactly one selection range covering exactly one row;
        ''' enableControls stays False otherwise, so multi-row or empty selections disable both
        ''' controls and blank the label.
        ''' </summary>
        Private Sub updateAssetOrderTextBasedOnSelectedAsset()
            Try
                Dim cs As FarPoint.Win.Spread.Model.CellRange()
                Dim enableControls As Boolean

                cs = _sheetView.GetSelections
                lblCurrentOrder.Text = ""
                If cs.Length = 1 Then
                    If cs(0).RowCount = 1 Then
                        ' The label is one-based: sheet row 0 shows 1.
                        lblCurrentOrder.Text = cs(0).Row + 1
                        enableControls = True
                    End If
                End If

                txtOrder.Enabled = enableControls
                btnAcceptOrderChange.Enabled = enableControls
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Button Events"
        Private Sub btnAddList_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                WatchList_Create()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnRemoveList_click(ByVal sender As Object, ByVal e As System.EventArgs)

            'remove based on Site and Selected Watchlist

            Call checkRights()

            If _createWLRight Then
                WatchList_Remove()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnEditList_click(ByVal sender As Object, ByVal e As System.EventArgs)

            'edit based on Site and Selected Watchlist

            Call checkRights()

            If _createWLRight Then
                WatchList_Edit()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>
        ''' Unsaved item changes are offered for saving before the copy; if the user declines, only
        ''' a pending summary change is warned about. The copy runs whether or not anything was
        ''' saved.
        ''' </summary>
        Private Sub btnCopyList_click(ByVal sender As Object, ByVal e As System.EventArgs)


            Call checkRights()

            If _createWLRight Then
                If _selectedWLItemsAdded Or _isWLItemsChanged Then
                    If Prompt_performSaveWatchListBeforeFunction() Then
                        WatchList_DB_UpdateListItems()
                    Else

                        If _isWLSummaryDefChanged Then
                            'warn user the edits to summary were not saved
                            WatchList_SummaryChangeNotSaved()
                        End If
                    End If
                End If

                WatchList_copy()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnAddItem_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                ' The asset count is refreshed after the add so the displayed total includes the
                ' new item; the remove handler below follows the same order.
                AddAssetToSelectedList()
                UpdateAssetCount()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnRemoveItem_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                RemoveSelectedAssetFromList()
                UpdateAssetCount()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnSelectAllItems_click(ByVal sender As Object, ByVal e As System.EventArgs)
            fpsSegmentsAndAssets_SelectAll()
        End Sub

        Private Sub btnUpdateList_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                UpdateSelectedList()
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnItemDown_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                ' Both arrow buttons pass -1 as the second argument; only the direction flag
                ' differs between them.
                ChangeOrderSequenceBy(False, -1)
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnItemUp_click(ByVal sender As Object, ByVal e As System.EventArgs)

            Call checkRights()

            If _createWLRight Then
                ChangeOrderSequenceBy(True, -1)
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub txtOrder_KeyDown(sender As Object, e As KeyEventArgs)

            Call checkRights()

            If _createWLRight Then
                If e.KeyCode = Keys.Enter Then
                    ' Val reads the leading number of the text and gives 0 for non-numeric text;
                    ' an entry of 3 calls ChangeOrderSequenceBy with 2, converting the one-based
                    ' order shown in lblCurrentOrder to a zero-based row. An entry of 0 passes the
                    ' check and yields -1, the same argument the arrow buttons pass.
                    If Val(txtOrder.Text.Trim()) > -1 Then
                        ChangeOrderSequenceBy(True, Val(txtOrder.Text.Trim()) - 1)
                    End If
                ElseIf Not (e.KeyValue >= 0 Or e.KeyValue <= 9) Then
                    e.Handled = False
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnAcceptOrderChange_Click(sender As Object, e As EventArgs)

            Call checkRights()

            If _createWLRight Then
                ' Same conversion as the Enter key path in txtOrder_KeyDown: the typed one-based
                ' position minus one.
                If Val(txtOrder.Text.Trim()) > -1 Then
                    ChangeOrderSequenceBy(True, Val(txtOrder.Text.Trim()) - 1)
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Not authorized to create or edit watchlists for this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Sub

        Private Sub revertOrderBtn_Click(sender As Object, e As EventArgs) Handles revertOrderBtn.Click
            ' Reloads the current watch list with True, discarding the order shown on the sheet in
            ' favour of the reloaded one.
            refreshCurrentWatchList(True)
        End Sub


#End Region

#Region "TreeView Methods"
        Private Sub TreeViewLeft_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
            Dim siteCode As String
            Dim userTagIdent As String

            ' During formInitialize the cursor is the wait cursor, so item handling and count
            ' updates are skipped while the tree is being built programmatically.
            If Me.Cursor IsNot Cursors.WaitCursor Then

                TreeviewAfterItemSelected()
                UpdateAssetCount()
                UpdateSelectedAssetCount()

            End If

            siteCode = ""
            userTagIdent = ""

            ' Only asset and sensor nodes push a site selection; every other node type exits here.
            ' An asset or sensor node with no row still passes empty site and tag strings.
            Select Case _selectedWLTreeViewTag.treetype
                Case selectedTreeItemTypes.asset, selectedTreeItemTypes.sensor_num
                    If _selectedWLTreeViewTag.row IsNot Nothing Then
                        siteCode = _selectedWLTreeViewTag.row.Item("site_code")
                        userTagIdent = _selectedWLTreeViewTag.row.Item("user_tag_ident")
                    End If
                Case Else
                    Exit Sub
            End Select

            _assetInterface.updateSiteActiveSelections(siteCode, userTagIdent, True, tree_form_type.none)
        End Sub

        Private Sub TreeViewLeft_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            ' Selection is cancelled while loading, but TreeviewBeforeItemSelected is still called
            ' afterwards even for a cancelled selection.
            If Me.Cursor Is Cursors.WaitCursor Then
                e.Cancel = True
            End If

            TreeviewBeforeItemSelected()
        End Sub

        Private Sub TreeViewLeft_DragEnter(sender As Object, e As DragEventArgs)
        End Sub

        Private Sub TreeViewLeft_DragLeave(sender As Object, e As EventArgs)
        End Sub

        Private Sub TreeViewLeft_DragOver(sender As Object, e As DragEventArgs)
        End Sub

        Private Sub TreeViewLeft_DragDrop(sender As Object, e As DragEventArgs)
        End Sub

        Private Sub PanelLeft_Resize(sender As Object, e As EventArgs)
        End Sub



#End Region

#Region "Initialization"
        Public Sub formInitialize(Optional ByVal is_refresh As Boolean = False, Optional ByVal is_initial_startup As Boolean = False)

            ' Must run before purgeOffSiteWatchLists, which looks up each watch list's site in
            ' this agent-on-site data set.
            _agentOnSiteDS = PdO.getAgentOnSiteList(, UI.activeselection.agent.agent_org_site, UI.activeselection.agent.agent_uuid)

            rtfSummary.Text = ""
            Cursor.Current = Cursors.WaitCursor

            listChanged(False)

            ' The sheet is reset to no rows with its column header hidden before any lists are
            ' loaded.
            _sheetView = fpList.ActiveSheet
            _sheetView.ColumnHeaderVisible = False
            _sheetView.Rows.Count = 0

            loadWLImageList()
            createSelectedWLLayoutDataSet()

            Try
                loadSitesDataSet()
                _watchListsListDS = PdO.getWatchlistlist()
                purgeOffSiteWatchLists()
                addSiteNameToWatchListDataSet(_watchListsListDS)

                If _watchListsListDS.Tables.Count > 0 Then
                    loadTreeViewWatchLists()
                End If

                ' _isPassed is only set here; on failure the catch restores the cursor and exits,
                ' leaving it unchanged and skipping the tree focus and first-node selection.
                _isPassed = True
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Unable to load the WatchLists."))
                Cursor.Current = Cursors.AppStarting
                Exit Sub
            End Try

            ' Assumes that when the items data set has any table, one is named item; an empty item
            ' table resets the order sequence to 1.
            If _selectedWatchlistItemsDS.Tables.Count > 0 Then
                If Not _selectedWatchlistItemsDS.Tables("item").Rows.Count > 0 Then
                    _orderseq = 1
                End If
            End If

            TreeViewLeft.Focus()

            ' _isFormLoaded is cleared after use, so the first node is only auto-selected once. If
            ' assigning it throws, the my-list node is expanded instead.
            If _isFormLoaded Then
                Try
                    TreeViewLeft.SelectedNode = _firstWLNode
                Catch ex As Exception
                    _myListTreeNode.Expand()
                End Try
                _isFormLoaded = False
            End If

            Cursor.Current = Cursors.AppStarting
        End Sub

        Private Sub loadSitesDataSet()
            ' The sites list is fetched once and cached; later initializations, including
            ' refreshes, reuse it.
            If _sitesDS Is Nothing Then
                _sitesDS = PdO.getSitesList()
            End If
        End Sub

        Private Function replaceCharacters(ByVal watchlist_name As String) As String
            ' Removes only the characters / \ * ? and :, e.g. A/B:C becomes ABC; any other
            ' character is kept.
            Dim result As String = Replace(watchlist_name, "/", "")
            result = Replace(result, "\", "")
            result = Replace(result, "*", "")
            result = Replace(result, "?", "")
            result = Replace(result, ":", "")
            Return result
        End Function

        Public Sub loadWLImageList()
            Dim i As Integer
            Dim iconPath As String
            ' The position of each name here is the image index in ImageList1. An icon that fails
            ' to load is skipped, so every later icon moves down one index.
            Dim iconNames() As String = {"base_site.ico", "watchlist.ico", "worldh.ico", "myList.ico", "condition_normal.ico", "condition_observe.ico", "condition_warning.ico", "condition_severe.ico", "condition_unassigned.ico"}

            Dim oldImageList As ImageList = ImageList1
            ImageList1 = New ImageList()
            ImageList1.ImageSize = New Size(16, 16)
            ImageList1.ColorDepth = ColorDepth.Depth32Bit
            ImageList1.Images.Clear()

            For i = 0 To iconNames.Length - 1
                Try
                    ' Looks first in the Icons folder beside this assembly, then in the ui
                    ' component location, then falls back to the default icon.
                    iconPath = Path.Combine(_assemblyLocation, "Icons", iconNames(i))
                    If Not File.Exists(iconPath) Then
                        iconPath = Path.Combine(CStr(UI.getcomponentAssemblyLocation("ui")), iconNames(i))
                        If Not File.Exists(iconPath) Then
                            iconPath = CStr(UI.returnDefaultIcon())
                        End If
                    End If
                    ' Each icon is loaded at 16 by 16 and stored as a bitmap; the Using block
                    ' disposes the Icon once its bitmap has been added.
                    Using ico As New Icon(iconPath, ImageList1.ImageSize)
                        ImageList1.Images.Add(ico.ToBitmap())
                    End Using
                Catch ex As Exception
                End Try
            Next

            ' The tree is switched to the new list before the old one is disposed, so it never
            ' points at a disposed list.
            TreeViewLeft.ImageList = ImageList1
            If oldImageList IsNot Nothing AndAlso oldImageList IsNot ImageList1 Then
                oldImageList.Dispose()
            End If
        End Sub

        Private Sub purgeOffSiteWatchLists()
            Dim rowsToRemove As ArrayList

            Try
                ' Rows are collected first and removed afterwards because removing from Rows
                ' inside the For Each would break the enumeration.
                rowsToRemove = New ArrayList
                Dim row As DataRow

                For Each row In _watchListsListDS.Tables("q_belmemex_watch_list_list").Rows
                    ' And binds tighter than Or, so a list is dropped when its site is neither one
                    ' of the agent's sites nor BELMEMEX_SITE_CODE, or when rstat_type_code is not
                    ' 1, whatever its site.
                    If _agentOnSiteDS.Tables("q_belmemex_agent_on_site_list").Select("site_code='" & row("site_code") & "'").Length = 0 And row("site_code") <> BELMEMEX_SITE_CODE Or row("rstat_type_code") <> 1 Then
                        rowsToRemove.Add(row)
                    End If
                Next

                For i As Integer = 0 To rowsToRemove.Count - 1
                    _watchListsListDS.Tables("q_belmemex_watch_list_list").Rows.Remove(rowsToRemove(i))
                Next

                ' AcceptChanges commits the table so the remaining rows carry no pending changes.
                ' Any exception is swallowed, which can leave the list only partly purged.
                _watchListsListDS.AcceptChanges()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' In standalone mode the right is always granted; otherwise it comes from the agent's
        ''' rights. If the check throws, _createWLRight keeps whatever value it had before.
        ''' </summary>
        Private Sub checkRights()
            Try
                If UI.activeSelection.appMode <> AppMode.standalone Then
                    _createWLRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.createWatchlist)
                Else
                    _createWLRight = True
                End If
            Catch ex As Exception
            End Try
        End Sub
#End Region

    End Class

End Namespace
