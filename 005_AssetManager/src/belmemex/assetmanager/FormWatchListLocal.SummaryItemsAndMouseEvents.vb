' Builds rich-text and tooltip summaries of watch lists and their items, keeps the tree and spread
' selection in step with an asset chosen elsewhere, and adds or removes helper columns (site_name,
' is_empty) on watch list datasets. Removing items follows one path:
' removeAndSaveSelectedAssetFromList calls removeSelectedAssetFromList, which runs
' deleteListItems; that deletes the matching rows, renumbers ordering_seq and reloads the spread
' through watchList_RemoveItems, and then UpdateSelectedList saves. These members share the form's
' _selectedWatchListDS, _selectedWatchlistItemsDS, _sheetView and tree tags. The mouse handlers
' share the _listTooltip* fields to decide when a tooltip is shown again or cleared.
Imports Utilities
Imports System.Linq
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Printing
Imports belmemex.ui
Imports System.ComponentModel
Imports FarPoint.Win
Imports System.Drawing
Imports System.Data.SqlClient
Imports belmemex.util
Imports System.Reflection

Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits BelmemexForm

    ''' <summary>
    ''' Writes a labelled summary into the given box, appending at the caret. The item count is the
    ''' displayed sheet's row count when no row is passed. When a row is passed, the count is read
    ''' from that list's stored XML, and it stays "0" if the list or its "item" table is not found.
    ''' </summary>
    Private Sub getRTFSummaryForList(ByVal rich_text_box As RichTextBox, Optional ByVal Watchlist_tag_datarow As DataRow = Nothing)
        Dim itemCount As String = "0"
        ' Captured before the parameter is reassigned below, because later steps still need to
        ' know whether the caller supplied a row.
        Dim rowPassed As Boolean = Watchlist_tag_datarow IsNot Nothing
        Try
            rich_text_box.Text = ""
            If Watchlist_tag_datarow Is Nothing Then
                Watchlist_tag_datarow = _wlActiveTreeViewTag.row

                Dim itemRowCount As Integer = _sheetView.Rows.Count
                itemCount = itemRowCount.ToString
            Else
                ' The list's stored data is found in _selectedWatchListDS by id. Only the first
                ' match is read.
                Dim selected_listDR() As DataRow = _selectedWatchListDS.Tables("q_belmemex_watch_list").Select("watch_list_id = " & Watchlist_tag_datarow("watch_list_id"))
                If selected_listDR.Length > 0 Then
                    Dim tempWLDS As New DataSet
                    readWLDatasetDatatValue(selected_listDR(0), tempWLDS)
                    If tempWLDS.Tables.Contains("item") Then
                        Dim itemRowCount As Integer = tempWLDS.Tables("item").Rows.Count
                        itemCount = itemRowCount.ToString
                    End If
                End If
            End If
            ' With a row passed in, the list fields are written for that row. Otherwise which
            ' fields get written depends on the type of the active tree node. Only MyList and
            ' OtherList produce any text.
            Select Case If(rowPassed, selectedTreeItemTypes.MyList, _wlActiveTreeViewTag.treetype)
                Case selectedTreeItemTypes.None
                    ' do nothing
                Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName
                    ' do nothing
                Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite
                    ' do nothing
                Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                    ' Each field is written as a bold label followed by a regular-style value.
                    formattingRTFString(rich_text_box, MultiLang.Translate("Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, Watchlist_tag_datarow("watch_list_name").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    ' The selection is empty after each insert, so this inserts a line break at
                    ' the caret.
                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Date Created : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    ' A date that fails conversion leaves its value out, but the label and the
                    ' line break are still written.
                    Try
                        Dim createDate As String = Watchlist_tag_datarow("gmt_created").ToString.Trim
                        createDate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(createDate)
                        formattingRTFString(rich_text_box, createDate, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    Catch ex As Exception

                    End Try
                    rich_text_box.SelectedText &= vbCr

                    ' UserName
                    Dim createdByName As String
                    ' The creator and site come from the row passed in, or from
                    ' _wlCreatorAgentUUID and _wlSiteCode when no row is passed.
                    Dim result_agent As DataSet = PdO.getAgentList(, , If(rowPassed, Watchlist_tag_datarow("belmemex_agent_uuid").ToString, _wlCreatorAgentUUID))
                    ' When no agent matches, the UNKNOWN constant is shown instead of a name.
                    If result_agent.Tables("q_belmemex_agent_list").Rows.Count > 0 Then
                        createdByName = result_agent.Tables("q_belmemex_agent_list").Rows(0).Item("name").ToString
                    Else
                        createdByName = UNKNOWN
                    End If
                    formattingRTFString(rich_text_box, MultiLang.Translate("Created By : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, createdByName.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    rich_text_box.SelectedText &= vbCr

                    ' Site name
                    Dim site_result As DataSet = PdO.getSitesList(If(rowPassed, Watchlist_tag_datarow("site_code").ToString, _wlSiteCode))
                    Dim siteName As String
                    If site_result.Tables("site").Rows.Count > 0 Then
                        ' The site's display name comes from the user_tag_ident column.
                        siteName = site_result.Tables("site").Rows(0).Item("user_tag_ident").ToString
                    Else
                        siteName = UNKNOWN
                    End If
                    formattingRTFString(rich_text_box, MultiLang.Translate("Site Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, siteName.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Is shared? : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, Watchlist_tag_datarow("Is_Shared").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Items Count : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, itemCount.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                    rich_text_box.SelectedText &= vbCr

                    ' Description is the last field and gets no trailing line break.
                    formattingRTFString(rich_text_box, MultiLang.Translate("Description : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
                    formattingRTFString(rich_text_box, Watchlist_tag_datarow("description").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
                Case selectedTreeItemTypes.Invalid
                    ' do nothing 

            End Select
        Catch ex As Exception
            ' A failure outside the date step clears everything written so far, so a partial
            ' summary is not left in the box.
            rich_text_box.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' The font is set on the selection before inserting, so the inserted text takes that font and
    ''' style. An empty value is replaced by a single space, so at least one character always
    ''' follows a label.
    ''' </summary>
    Private Sub formattingRTFString(ByVal rich_text_box As RichTextBox, ByVal text_box_text As String, ByVal font_family As FontFamily, ByVal em_font_size As Single, ByVal font_style As FontStyle)
        rich_text_box.SelectionFont = New Font(font_family, em_font_size, font_style)
        If text_box_text = "" Then
            text_box_text = " "
        End If
        rich_text_box.SelectedText = text_box_text
    End Sub


    ''' <summary>
    ''' Acts only when exactly one item in the loaded list has this asset_UUID. It selects that
    ''' list's node in the tree, restripes the spread and highlights the asset's row.
    ''' _externalCallMade holds the caller's flag only while this method runs.
    ''' </summary>
    Public Sub UpdateSelection(site_id As String, asset_UUID As String, original_site As String, Optional external_call_made As Boolean = False)
        If _selectedWatchlistItemsDS.Tables.Count = 0 Then Exit Sub
        _externalCallMade = external_call_made
        Dim foundRows As DataRow() = _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID='" + asset_UUID + "'")
        If foundRows.Length > 0 Then
            ' The list id and site are taken from the first row of the currently loaded list, not
            ' from the parameters.
            Dim watchListId As String = _selectedWatchListDS.Tables(0).Rows(0)("watch_list_id")
            Dim siteCode As String = _selectedWatchListDS.Tables(0).Rows(0)("site_code")
            If foundRows.Length = 1 Then
                ' Walks the site nodes under the first root, then that site's list nodes. Tags are
                ' read late-bound through .row.
                For Each TreeNodeAssetSite As TreeNode In TreeViewLeft.Nodes(0).Nodes
                    If TreeNodeAssetSite.Tag.row.Item("site_code") = siteCode Then
                        For Each TreeNodeAsset As TreeNode In TreeNodeAssetSite.Nodes
                            If TreeNodeAsset.Tag.row.Item("watch_list_id") = watchListId Then
                                TreeViewLeft.SelectedNode = TreeNodeAsset
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                Dim tagStringFound As Boolean = False
                ' Every row is restriped: even indexes get WhiteSmoke and odd ones get White, so
                ' row 0 is WhiteSmoke and row 1 is White. The first row whose tag matches becomes
                ' active and LightBlue. Rows after it only get striping.
                For indexInt = 0 To fpList.ActiveSheet.Rows.Count - 1
                    If indexInt Mod 2 = 0 Then
                        fpList.ActiveSheet.Rows(indexInt).BackColor = Color.WhiteSmoke
                    Else
                        fpList.ActiveSheet.Rows(indexInt).BackColor = Color.White
                    End If
                    If Not tagStringFound Then
                        Dim r As Row = fpList.ActiveSheet.Rows(indexInt)
                        Dim tempTag As TagDataTreeList = getActiveTagFromRow(indexInt)
                        If tempTag.asset_UUID = asset_UUID Then
                            fpList.ActiveSheet.ActiveRowIndex = indexInt
                            fpList.ActiveSheet.Rows(indexInt).BackColor = Color.LightBlue
                            tagStringFound = True
                        End If
                    End If
                Next
            End If
        End If
        _externalCallMade = False
    End Sub

    ''' <summary>
    ''' Reloads the whole sheet only when the asset is in the loaded list. The other arguments are
    ''' not read here, and a missing "item" table is swallowed.
    ''' </summary>
    Public Sub UpdateAssetHealth(asset_UUID As String, asset_org_site As String, health_name As String, health_color As String, health_level_id As String)
        Try
            If _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID='" + asset_UUID + "'").Length > 0 Then refreshCurrentSheetView()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds site_name if it is missing and fills it by a trimmed site_code lookup in _sitesDS. Rows
    ''' with no matching site keep their old value.
    ''' </summary>
    Private Sub addSiteNameToWatchListDataSet(ByRef watchlist_dataset As DataSet)
        Try
            If Not watchlist_dataset.Tables(0).Columns.Contains("site_name") Then
                watchlist_dataset.Tables(0).Columns.Add("site_name")
            End If
            For idx = 0 To watchlist_dataset.Tables(0).Rows.Count - 1
                Dim siteDR() As DataRow = _sitesDS.Tables(0).Select("site_code='" + watchlist_dataset.Tables(0).Rows(idx).Item("site_code").ToString.Trim + "'")
                If siteDR.Length > 0 Then
                    watchlist_dataset.Tables(0).Rows(idx).Item("site_name") = siteDR(0).Item("user_tag_ident")
                End If
            Next
            ' Accepting changes keeps the filled names from showing as pending row modifications.
            watchlist_dataset.AcceptChanges()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets is_empty to 0 only when at least one item in a list's stored XML exists in
    ''' _localAssetsListDS with the same asset_org_site and asset_UUID. Otherwise it sets 1. If the
    ''' column already exists, Add throws and the outer catch leaves every row unchanged, so
    ''' removeIsEmptyWLColumn must run before a second call.
    ''' </summary>
    Private Sub createAndSetIsEmptyWLColumn(ByRef watchlist_dataset As DataSet)
        Try
            watchlist_dataset.Tables(0).Columns.Add("is_empty")
            For idx = 0 To watchlist_dataset.Tables(0).Rows.Count - 1
                Dim dataRow As DataRow = watchlist_dataset.Tables(0).Rows(idx)
                ' A data_value equal to this literal is marked empty without parsing.
                If dataRow.Item("data_value") <> "<WatchList />" Then
                    ' Starts at 1, so XML that fails to parse or has no table also counts as
                    ' empty.
                    Dim isEmptyVal As Integer = 1
                    Try
                        Dim tempWLDS As New DataSet
                        Dim strReader As New IO.StringReader(dataRow.Item("data_value"))
                        tempWLDS.ReadXml(strReader)

                        For indexInt = 0 To tempWLDS.Tables(0).Rows.Count - 1
                            Dim currentListRowDR As DataRow = tempWLDS.Tables(0).Rows(indexInt)
                            ' Example: for a list with items A, B and C where only B is local, the
                            ' check stops at B and the list gets is_empty 0.
                            Dim activeAssetsDR As DataRow() = _localAssetsListDS.Tables(0).Select("asset_org_site='" & currentListRowDR("asset_org_site") & "' and asset_UUID='" & currentListRowDR("asset_UUID").ToString & "'")
                            If activeAssetsDR.Length > 0 Then
                                isEmptyVal = 0
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    dataRow.Item("is_empty") = isEmptyVal
                Else
                    dataRow.Item("is_empty") = 1
                End If
            Next
            watchlist_dataset.AcceptChanges()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub removeIsEmptyWLColumn(ByRef watchlist_dataset As DataSet)
        Try
            If watchlist_dataset.Tables(0).Columns.Contains("is_empty") Then
                watchlist_dataset.Tables(0).Columns.Remove("is_empty")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False if an exception reaches this level or if either inner call, which catch
    ''' their own errors, returns False.
    ''' </summary>
    Public Function removeAndSaveSelectedAssetFromList() As Boolean
        ' Removal runs before saving, so the save writes the reduced list. UpdateSelectedList is
        ' still called when removal returned False.
        Try
            Dim removed As Boolean = removeSelectedAssetFromList()
            Dim saved As Boolean = UpdateSelectedList()
            Return removed AndAlso saved
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes only when the selected tree node is a MyList. Other node types get a message but
    ''' still return True, so False means an exception was raised.
    ''' </summary>
    Private Function removeSelectedAssetFromList() As Boolean
        Try
            Dim thisWatchList As WatchListTreeViewTag = CType(TreeViewLeft.SelectedNode.Tag, WatchListTreeViewTag)
            Select Case thisWatchList.treetype
                Case selectedTreeItemTypes.MyList
                    deleteListItems()
                Case Else
                    MessageBox.Show(MultiLang.Translate("Please Select a list in My List."))
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each row in each selected cell range is checked. An item row is deleted only when exactly
    ''' one row matches both asset_org_site and asset_UUID. AcceptChanges after each Delete removes
    ''' it from the table at once, and the row's tag is marked Deleted.
    ''' </summary>
    Sub deleteListItems()
        If _selectedWatchlistItemsDS.Tables.Count > 0 Then
            Dim cr() As CellRange = _sheetView.GetSelections
            For Each Range As CellRange In cr
                For i = 0 To Range.RowCount - 1
                    Dim x As Int16 = Range.Row + i
                    _activeTag = getActiveTagFromRow(x)
                    If Not _activeTag Is Nothing Then
                        Dim listItemDRarray As DataRow() = _selectedWatchlistItemsDS.Tables("item").Select("asset_org_site = '" + _activeTag.asset_org_site + "' AND asset_UUID = '" + _activeTag.asset_UUID + "'")
                        If (listItemDRarray.Length = 1) Then
                            listItemDRarray(0).Delete()
                            _selectedWatchlistItemsDS.AcceptChanges()
                            _activeTag.rowStatus = TagDataTreeList.AssetRowStatus.Deleted
                            listChanged(True)
                        End If
                    End If
                Next
            Next
            ' After all deletions the remaining items are renumbered, and the spread is rebuilt
            ' from the reduced table.
            Update_dsListItemsOrderingSequence(_selectedWatchlistItemsDS)
            _selectedWatchlistItemsDS.AcceptChanges()
            watchList_RemoveItems()
        End If
    End Sub

    ''' <summary>
    ''' Saves only when the list's owner uuid equals the current agent's uuid. Otherwise it shows an
    ''' error. It returns True in both cases, so False means an exception was raised.
    ''' </summary>
    Private Function UpdateSelectedList() As Boolean
        Try
            Dim thisWatchList As WatchListTreeViewTag = CType(TreeViewLeft.SelectedNode.Tag, WatchListTreeViewTag)
            If _activeTreeViewTagDR("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid Then
                watchList_DB_UpdateListItems()
            Else
                MessageBox.Show(MultiLang.TranslateFormat("{0} is not authorized to Save an item to the WatchList.", UI.activeSelection.agent.agent_name), MultiLang.Translate("Not Authorized"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sorts the items by their current ordering_seq and rewrites them as 1..n, zero-padded to four
    ''' digits. Example: after removing 0002 from 0001, 0002 and 0003, the rest become 0001 and
    ''' 0002. The Int16 counter overflows for lists longer than 32,766 items.
    ''' </summary>
    Private Sub Update_dsListItemsOrderingSequence(ByRef watchListItemsDS As DataSet)
        Dim watchListItemsDR As DataRow()
        watchListItemsDR = watchListItemsDS.Tables("item").Select("", "ordering_seq ASC")
        Dim i_as_short As Int16 = 1
        For Each dr In watchListItemsDR
            dr("ordering_seq") = Format(i_as_short, "0000")
            i_as_short += 1
        Next
    End Sub

    Private Function watchList_RemoveItems() As Boolean
        Try
            If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                ' The selection is captured before the reload, so the new selection is placed
                ' relative to where the user was.
                Dim cr() As CellRange = _sheetView.GetSelections
                If fillWatchListDSWithSelectedWatchListAssets() Then
                    loadSpreadWithSelectedWatchlistAssets()
                End If
                ' Selects the row above the first selected row, clamped to 0. A selection at row 4
                ' gives row 3, and one at row 0 stays at 0. With no selection, cr(0) throws and
                ' the function returns False.
                Dim newSel As Int16 = cr(0).Row - 1
                If newSel < 0 Then
                    newSel = 0
                End If
                fpList_SelectionManuallyChange(newSel, 1)
                listChanged(True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub fpList_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles fpList.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Releasing the right button clears the spread's tooltip.
            ToolTip1.SetToolTip(fpList, "")
        End If
    End Sub

    ''' <summary>
    ''' A right click shows the clicked item's summary as a tooltip. The click is ignored while an
    ''' activity is running or the list is changing.
    ''' </summary>
    Private Sub fpList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles fpList.MouseDown
        If _runningActivity Or _isFPlistChanging Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim cr As CellRange = fpList.GetCellFromPixel(0, 0, e.X, e.Y)
            _listTooltipMouseMoveRow = cr.Row

            ' Processes pending messages for about 5 ms. The check that follows requires the
            ' pointer to still be over the same row.
            Dim endTime As DateTime = DateTime.Now.AddMilliseconds(5)
            Do
                Application.DoEvents()
            Loop Until DateTime.Compare(DateTime.Now, endTime) >= 0

            ' The summary is shown only for a valid row that differs from _listTooltipCurrentRow
            ' and is still under the pointer.
            If _listTooltipMouseMoveRow <> _listTooltipCurrentRow And (_listTooltipMouseMoveRow > -1) And (_listTooltipMouseMoveRow = fpList.GetCellFromPixel(0, 0, e.X, e.Y).Row) Then
                Dim listItem As TagDataTreeList = getActiveTagFromRow(_listTooltipMouseMoveRow)
                Using rtb As New RichTextBox
                    ' Layout data is matched to the item by OrderSeq equal to its ordering_seq.
                    ' Only the plain text of the temporary rich-text box is used.
                    Dim foundRows As DataRow() = _selectedWatchListLayoutDataDS.Tables("data").Select("OrderSeq='" + listItem.ordering_seq + "'")
                    getRTFAssetSummary(foundRows, listItem, rtb)
                    ToolTip1.SetToolTip(fpList, rtb.Text)
                End Using
            ElseIf _listTooltipMouseMoveRow = -1 Or _sheetView.RowCount = 0 Then
                ' A click outside any row, or on an empty sheet, shows a hint instead.
                ToolTip1.SetToolTip(fpList, MultiLang.Translate("Place mouse pointer over an item in watch list for details."))
            End If
        Else
            ToolTip1.SetToolTip(fpList, "")
        End If
    End Sub

    Private Sub fpList_MouseLeave(sender As Object, e As System.EventArgs) Handles fpList.MouseLeave
        ' Both row trackers are reset so the next right click in the spread is treated as new.
        _listTooltipMouseMoveRow = -1
        _listTooltipCurrentRow = -1
        ToolTip1.SetToolTip(fpList, "")
    End Sub

    Private Sub fpList_MouseEnter(sender As Object, e As System.EventArgs) Handles fpList.MouseEnter
        ' Resetting the current row lets the first right click after entering always pass the
        ' "different row" test.
        _listTooltipCurrentRow = -1
    End Sub

    ''' <summary>
    ''' While the form has focus, waits about 800 ms while processing messages, then shows the
    ''' summary's plain text as its tooltip.
    ''' </summary>
    Private Sub rtfSummary_MouseEnter(sender As Object, e As EventArgs) Handles rtfSummary.MouseEnter
        If _runningActivity Or _isFPlistChanging Then Exit Sub
        If Me.ContainsFocus Then
            Dim endTime As DateTime = DateTime.Now.AddMilliseconds(800)
            Do
                Application.DoEvents()
            Loop Until DateTime.Compare(DateTime.Now, endTime) >= 0
            ToolTip1.SetToolTip(rtfSummary, rtfSummary.Text)
        Else
            ToolTip1.SetToolTip(rtfSummary, "")
        End If
    End Sub

    ''' <summary>
    ''' A right button press shows a tooltip for the node under the pointer, chosen by node type. It
    ''' is skipped when the node equals _listToolTipCurrentNode. Site tooltips last 50000 ms and the
    ''' others 10000 ms.
    ''' </summary>
    Private Sub TreeViewLeft_RClick_Down(sender As Object, e As MouseEventArgs) Handles TreeViewLeft.MouseDown
        If _runningActivity Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Me.ContainsFocus Then
                Dim n As TreeNode = TreeViewLeft.GetNodeAt(e.X, e.Y)
                If n IsNot Nothing AndAlso n IsNot _listToolTipCurrentNode Then
                    Dim selectedType As WatchListTreeViewTag = CType(n.Tag, WatchListTreeViewTag)
                    Select Case selectedType.treetype
                        Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                            Using rtb As New RichTextBox
                                ' Passing the node's row makes getRTFSummaryForList describe that
                                ' list, not the active one.
                                getRTFSummaryForList(rtb, selectedType.row)
                                ToolTip1.Show(rtb.Text, TreeViewLeft, e.X + 15, e.Y + 15, 10000)
                            End Using
                        Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite
                            ' The list count is the number of child nodes under the site node.
                            ToolTip1.Show(MultiLang.Translate("Site : ") + n.Text + vbCrLf + MultiLang.Translate("List Count : ") + n.Nodes.Count.ToString, TreeViewLeft, e.X + 15, e.Y + 15, 50000)
                        Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName
                            ToolTip1.Show(MultiLang.Translate("Owner Name : ") + n.Text, TreeViewLeft, e.X + 15, e.Y + 15, 10000)
                        Case Else
                            ToolTip1.Hide(TreeViewLeft)
                    End Select
                    ' Remembering the node stops repeated presses on it from reshowing the tooltip
                    ' until the pointer leaves the tree or presses on empty space.
                    _listToolTipCurrentNode = n
                Else
                    If n Is Nothing Then
                        ToolTip1.SetToolTip(TreeViewLeft, "")
                        _listToolTipCurrentNode = Nothing
                    End If
                End If
            Else
                ToolTip1.SetToolTip(TreeViewLeft, "")
            End If
        End If
    End Sub

    Private Sub TreeViewLeft_RClick_Up(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeViewLeft.MouseUp
        ' The tooltip is hidden on release, so tree tooltips stay up only while the button is
        ' held.
        ToolTip1.Hide(TreeViewLeft)
    End Sub

    ''' <summary>
    ''' Has no Handles clause. When wired to the tree's NodeMouseHover event, it clears the tree's
    ''' static tooltip.
    ''' </summary>
    Private Sub TreeViewLeft_NodeMouseHover(sender As Object, e As System.Windows.Forms.TreeNodeMouseHoverEventArgs)
        ToolTip1.SetToolTip(TreeViewLeft, "")
    End Sub

    Private Sub TreeViewLeft_MouseLeave(sender As Object, e As EventArgs) Handles TreeViewLeft.MouseLeave
        ' Clearing the last node lets the same node show its tooltip again after the pointer
        ' returns.
        _listToolTipCurrentNode = Nothing
    End Sub

    Private Sub FormWatchList_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Drops the form reference held in clsFormRef.FormWatchList.
        clsFormRef.FormWatchList = Nothing
    End Sub

    Public Sub SetupTestSetupPanel(ByVal my_dataset As DataSet)
        ' The controls are copied to an array first, so they can be disposed after Clear without
        ' iterating the collection while it changes.
        Dim oldControls As Control() = pnlTestSetup.Controls.Cast(Of Control)().ToArray()
        pnlTestSetup.Controls.Clear()
        For Each oldControl As Control In oldControls
            oldControl.Dispose()
        Next
        Dim testSetupPane As FpSpread = Global.belmemex.util.Spreads.CreateTestSetupPanel(UI, my_dataset, True)
        With testSetupPane
            .Dock = DockStyle.Fill
            ' The panel takes the new spread's height before the spread is added to it.
            pnlTestSetup.Height = .Height
            pnlTestSetup.Controls.Add(testSetupPane)
        End With
    End Sub

End Class
End Namespace
