' Builds plain-text summaries of watch lists and list items for tooltips and for the summary box.
' It also keeps tooltips in step with right mouse clicks on the item grid and on the watch list
' tree, refreshes the grid when a changed asset is in the open list, and keeps the asset and
' selection count labels current. The grid handlers share _listTooltipMouseMoveRow and
' _listTooltipCurrentRow, and the tree handlers share _listTooltipCurrentNode. Enter and leave
' handlers reset these so that a later right-click can show a tooltip again. Each tooltip is built
' in a scratch RichTextBox whose plain Text is then passed to ToolTip1.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports ZenroLin
Imports Util
Imports belmemex.util
Imports belmemex.util.BelmemexGlobalVariables
Imports belmemex.util.BelmemexGlobalMethods
Imports TreeViewUtil.belmemexTreeView
Imports System.ComponentModel

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm

#Region "Property Variables"
#End Region

    ''' <summary>
    ''' Writes labelled fields into the given box, each as a bold label and a regular value,
    ''' separated by carriage returns. With no row, the list comes from the tree's selected tag and
    ''' the item count from the grid. With a row, the count comes from the list's stored items.
    ''' </summary>
    Private Sub getRTFSummaryForList(ByVal rich_text_box As RichTextBox, Optional ByVal incoming_data_row As DataRow = Nothing)
        Try
            rich_text_box.Text = ""
            Dim num_of_rows As String = "0"
            ' A missing row is what selects the path that uses the tree selection and the grid,
            ' rather than the database lookup.
            Dim is_Export As Boolean = (incoming_data_row Is Nothing)

            If is_Export Then
                incoming_data_row = _selectedWLTreeViewTag.row
                num_of_rows = _sheetView.Rows.Count.ToString
            Else
                ' Looks up the list again by id and reads its stored item data into a new DataSet.
                ' If no list row matches or no "item" table is read, the count stays "0".
                Dim row_watchlist = CType(PdO.getWatchList(incoming_data_row("watch_list_id")), DataSet)
                Dim draw_array As DataRow() = row_watchlist.Tables("q_belmemex_watch_list").Select("watch_list_id = " & incoming_data_row("watch_list_id"))
                If draw_array.Length > 0 Then
                    Dim ds_watchlistItems As New DataSet
                    readWLDatasetDatatValue(draw_array(0), ds_watchlistItems)
                    If ds_watchlistItems.Tables.Contains("item") Then
                        num_of_rows = ds_watchlistItems.Tables("item").Rows.Count
                        num_of_rows = num_of_rows.ToString
                    End If
                End If
            End If

            ' With no row passed in, the branch follows the type of the node selected in the tree;
            ' a row passed in is always for a list. Other types leave the box empty after the clear
            ' above.
            Select Case If(is_Export, _selectedWLTreeViewTag.treetype, selectedTreeItemTypes.MyList)
#Region "None"
                Case selectedTreeItemTypes.None

#End Region
#Region "Name (owner)"
                Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName

#End Region
#Region "Site"
                Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite

#End Region
#Region "WatchList Item"
                Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                    formattingRTFString(rich_text_box, MultiLang.Translate("Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    formattingRTFString(rich_text_box, incoming_data_row("watch_list_name").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)

                    ' After each insert the caret sits after the new text with nothing selected,
                    ' so this puts a line break at the caret.
                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Date Created : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    Dim date_created_str As String

                    ' If the date is missing or won't convert, only the value is skipped. The bold
                    ' "Date Created : " label stays with nothing after it, and the rest of the
                    ' summary is still written.
                    Try
                        date_created_str = incoming_data_row("gmt_created").ToString.Trim
                        date_created_str = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CType(date_created_str, Date))
                        formattingRTFString(rich_text_box, date_created_str, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
                    Catch ex As Exception

                    End Try


                    ' The creator and site come from the row passed in, or from _wlCreatorAgentUUID
                    ' and _wlSiteCode for the selected list. A lookup that finds no row shows
                    ' "unknown".
                    Dim ds_agent = CType(PdO.getAgentList(, , If(is_Export, _wlCreatorAgentUUID, incoming_data_row("belmemex_agent_uuid").ToString)), DataSet)
                    rich_text_box.SelectedText &= vbCr
                    Dim creator_agent_name_str As String
                    If ds_agent.Tables("q_belmemex_agent_list").Rows.Count > 0 Then
                        creator_agent_name_str = ds_agent.Tables("q_belmemex_agent_list").Rows(0)("name").ToString
                    Else
                        creator_agent_name_str = MultiLang.Translate("unknown")
                    End If

                    formattingRTFString(rich_text_box, MultiLang.Translate("Created By : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    formattingRTFString(rich_text_box, creator_agent_name_str.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)


                    rich_text_box.SelectedText &= vbCr

                    Dim ds_site = CType(PdO.getSitesList(If(is_Export, _wlSiteCode, incoming_data_row("site_code").ToString)), DataSet)
                    Dim site_name_str As String
                    If ds_site.Tables("site").Rows.Count > 0 Then
                        site_name_str = ds_site.Tables("site").Rows(0)("user_tag_ident").ToString
                    Else
                        site_name_str = MultiLang.Translate("unknown")
                    End If


                    formattingRTFString(rich_text_box, MultiLang.Translate("Site Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    formattingRTFString(rich_text_box, site_name_str.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)


                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Is shared? : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    ' Is_Shared is shown as its raw text, with no translation.
                    formattingRTFString(rich_text_box, incoming_data_row("Is_Shared").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)

                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Items Count : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    ' For example, a list whose stored data holds 12 item rows shows "Items Count
                    ' : 12".
                    formattingRTFString(rich_text_box, num_of_rows.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)

                    rich_text_box.SelectedText &= vbCr

                    formattingRTFString(rich_text_box, MultiLang.Translate("Description : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
                    formattingRTFString(rich_text_box, incoming_data_row("description").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)

#End Region
                Case selectedTreeItemTypes.Invalid


            End Select
        Catch ex As Exception
            ' Any other failure, for example a missing column in the row, leaves the box empty
            ' rather than half filled.
            rich_text_box.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Inserts text at the caret in the given font. Because the selection is empty after each
    ''' insert, later calls append in order with their own style.
    ''' </summary>
    Private Sub formattingRTFString(ByVal rich_text_box As RichTextBox, ByVal text_str As String, ByVal font_family As FontFamily, ByVal em_size As Single, ByVal font_style As FontStyle)
        Try
            rich_text_box.SelectionFont = New Font(font_family, em_size, font_style)
            ' An empty value is written as one space, so the field still gets a character in the
            ' regular style.
            If text_str = "" Then
                text_str = " "
            End If
            rich_text_box.SelectedText = text_str
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releasing the right button clears the tooltip that the matching MouseDown may have set.
    ''' </summary>
    Private Sub fpList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fpList.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ToolTip1.SetToolTip(fpList, "")
        End If

    End Sub

    ''' <summary>
    ''' A right-click on a grid row shows that item's summary as the grid's tooltip. A right-click
    ''' on empty space or on an empty grid shows a hint instead. Other buttons clear the tooltip.
    ''' </summary>
    Private Sub fpList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fpList.MouseDown
        Try
            ' Clicks are ignored while the form is busy or the grid is being changed.
            If (Me.Cursor Is Cursors.WaitCursor Or _isFPlistChanging) Then
                Return
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim cl As FarPoint.Win.Spread.Model.CellRange
                ' The row is -1 when the point is not over a row, and the ElseIf below handles
                ' that case.
                cl = fpList.GetCellFromPixel(0, 0, e.X, e.Y)
                _listTooltipMouseMoveRow = CType(cl.Row, Int16)
                'Force a wait so when the user moves the mouse quickly acros the control, we ignore the extra hits.
                Dim endWait As DateTime = DateTime.Now.AddMilliseconds(5)
                Do
                    Application.DoEvents()
                Loop While DateTime.Now < endWait
                ' The row must differ from _listTooltipCurrentRow, be a real row, and still be
                ' under the same point after the wait, because DoEvents may have let the grid
                ' change. A repeat click on the current row changes nothing.
                If _listTooltipMouseMoveRow <> _listTooltipCurrentRow And _listTooltipMouseMoveRow > -1 And _listTooltipMouseMoveRow = fpList.GetCellFromPixel(0, 0, e.X, e.Y).Row Then
                    Dim itemTagIs As TagDataTreeList = getActiveTagFromRow(_listTooltipMouseMoveRow)
                    Dim layoutData As DataSet = _selectedWatchListLayoutDataDS

                    ' The layout rows for the item are the ones whose OrderSeq matches the item
                    ' tag's ordering_seq.
                    Dim dr() As DataRow = layoutData.Tables("data").Select("OrderSeq='" + itemTagIs.ordering_seq + "'")

                    ' A scratch box is filled, and only its plain Text is used for the tooltip.
                    Dim rtfSummary As New Windows.Forms.RichTextBox
                    getRTFAssetSummary(dr, itemTagIs, rtfSummary)
                    ToolTip1.SetToolTip(fpList, rtfSummary.Text)
                ElseIf (_listTooltipMouseMoveRow = -1 Or _sheetView.RowCount = 0) Then
                    ToolTip1.SetToolTip(fpList, MultiLang.Translate("Place mouse pointer over an item in watch list for details."))
                End If
            Else
                ToolTip1.SetToolTip(fpList, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resetting both rows to -1 means that the next right-click on any row counts as a new row.
    ''' </summary>
    Private Sub fpList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles fpList.MouseLeave
        _listTooltipMouseMoveRow = -1
        _listTooltipCurrentRow = -1
        ToolTip1.SetToolTip(fpList, "")
        Return
    End Sub

    Private Sub fpList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fpList.MouseMove
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With the current row reset to -1, the first right-click on a row after entering always
    ''' passes the "different row" test.
    ''' </summary>
    Private Sub fpList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles fpList.MouseEnter
        _listTooltipCurrentRow = -1
    End Sub

    ''' <summary>
    ''' A right-click on a tree node, while the form holds focus, shows a tooltip that depends on
    ''' the node type. The tooltip is offset 15 px from the pointer and hidden again on MouseUp.
    ''' </summary>
    Private Sub TreeViewLeft_RClick_Down(sender As Object, e As MouseEventArgs) Handles TreeViewLeft.MouseDown
        Try
            If (Me.Cursor Is Cursors.WaitCursor) Then
                Return
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then

                If ContainsFocus Then
                    Dim nd As TreeNode = TreeViewLeft.GetNodeAt(e.X, e.Y)
                    ' A repeat right-click on the node that was just shown does nothing until the
                    ' pointer leaves the tree or another node is clicked.
                    If nd IsNot Nothing AndAlso nd IsNot _listTooltipCurrentNode Then
                        Dim wlt As WatchListTreeViewTag = CType(nd.Tag, WatchListTreeViewTag)
                        Select Case wlt.treetype
                            Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                                Using toolTipRTF As New Windows.Forms.RichTextBox
                                    ' Passing the node's row uses the lookup path of
                                    ' getRTFSummaryForList, so the count comes from the list's
                                    ' stored items rather than from the grid.
                                    getRTFSummaryForList(toolTipRTF, wlt.row)
                                    ToolTip1.Show(toolTipRTF.Text, TreeViewLeft, e.X + 15, e.Y + 15, 10000)
                                End Using
                            Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName
                                ToolTip1.Show(MultiLang.Translate("Owner Name : ") & nd.Text, TreeViewLeft, e.X + 15, e.Y + 15, 10000)
                            Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite
                                ' Site tooltips also show the number of child list nodes. For
                                ' example, a site node with 3 child lists shows "List Count : 3".
                                ToolTip1.Show(MultiLang.Translate("Site : ") & nd.Text & vbNewLine & MultiLang.Translate("List Count : ") & nd.Nodes.Count, TreeViewLeft, e.X + 15, e.Y + 15, 50000)
                            Case Else
                                ToolTip1.Hide(TreeViewLeft)
                        End Select

                        ' Remembering the node lets the check above skip it on the next click.
                        _listTooltipCurrentNode = nd
                    ElseIf nd Is Nothing Then
                        ToolTip1.SetToolTip(TreeViewLeft, "")
                        _listTooltipCurrentNode = Nothing
                    End If
                Else
                    ToolTip1.SetToolTip(TreeViewLeft, "")
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hiding on release means a tree tooltip stays up only while the right button is held.
    ''' </summary>
    Private Sub TreeViewLeft_RClick_Up(sender As Object, e As MouseEventArgs) Handles TreeViewLeft.MouseUp
        Try
            ToolTip1.Hide(TreeViewLeft)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the grid only when the changed asset's UUID is among the current list's items.
    ''' Changes to assets outside the list are ignored.
    ''' </summary>
    Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal health_name As String, ByVal health_color As String, ByVal health_level_id As String)
        Try
            If _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID='" + asset_UUID + "'").Length > 0 Then
                'health_color update
                Dim evt As New System.EventArgs
                ' The refresh menu's own click handler is reused, with an empty EventArgs.
                refresh_Click(_menuRefresh, evt)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal new_name As String)
        Try
            If _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID='" + asset_UUID + "'").Length > 0 Then
                'name update
                Dim evt As New System.EventArgs
                refresh_Click(_menuRefresh, evt)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String)
        Try
            If _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID='" + asset_UUID + "'").Length > 0 Then
                'namePlate Update
                Dim evt As New System.EventArgs
                refresh_Click(_menuRefresh, evt)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For example, 7 grid rows give "7 Assets", with the suffix translated.
    ''' </summary>
    Private Sub UpdateAssetCount()
        Try
            LabelAssetCount.Text = _sheetView.Rows.Count.ToString & MultiLang.Translate(" Assets")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds up the row counts of all selection ranges. For example, ranges of 3 rows and 2 rows
    ''' give "5 Selected".
    ''' </summary>
    Private Sub UpdateSelectedAssetCount()
        Try
            Dim cr() As FarPoint.Win.Spread.Model.CellRange
            Dim c As FarPoint.Win.Spread.Model.CellRange
            cr = _sheetView.GetSelections
            ' A total above Int16's range throws, and the Catch then leaves the label as it was.
            Dim scount As Int16 = 0
            If cr.Length > 0 Then
                For Each c In cr
                    scount += c.RowCount
                Next
            End If
            LabelSelectedCount.Text = scount & MultiLang.Translate(" Selected")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs)
        fpsSegmentsAndAssets_SelectAll()
    End Sub

    ''' <summary>
    ''' Selects every grid row as one range, then updates the multi-select data and the count label.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_SelectAll()
        Try
            Dim i As Int16 = -1
            i = _sheetView.Rows.Count

            ' Clearing first keeps the old ranges from stacking with the new one in the count.
            ssAssetList_ClearSelection()

            ' Starts at row 0 and spans the full row count, with -1 in the column arguments.
            _sheetView.AddSelection(0, -1, i, -1)
            UpdateMultiSelectDataSet()
            UpdateSelectedAssetCount()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears both the sheet's selection and the selection model, then sets the label to "0
    ''' Selected".
    ''' </summary>
    Private Sub ssAssetList_ClearSelection()
        _sheetView.ClearSelection()
        _sheetView.Models.Selection.ClearSelection()
        UpdateSelectedAssetCount()
    End Sub
    Private Sub rtfSummary_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfSummary.MouseEnter
        'If a wait cursor is being displayed, then return immediately.
        If (Me.Cursor Is Cursors.WaitCursor Or _isFPlistChanging) Then
            Return
        End If
        If ContainsFocus = True Then
            'Force a wait so when the user moves the mouse quickly acros the control, we ignore the extra hits.
            Dim endWait As DateTime = DateTime.Now.AddMilliseconds(800)
            Do
                Application.DoEvents()
            Loop While DateTime.Now < endWait

            ' The tooltip repeats the whole summary text, so content that is cut off in the box
            ' can still be read.
            ToolTip1.SetToolTip(rtfSummary, rtfSummary.Text)
        Else
            ToolTip1.SetToolTip(rtfSummary, "")
        End If


    End Sub
    Private Sub TreeViewLeft_NodeMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseHoverEventArgs)


    End Sub

    ''' <summary>
    ''' Forgetting the node lets a right-click on the same node show its tooltip again after the
    ''' pointer comes back.
    ''' </summary>
    Private Sub TreeViewLeft_MouseLeave(sender As Object, e As EventArgs) Handles TreeViewLeft.MouseLeave
        _listTooltipCurrentNode = Nothing
    End Sub

    ''' <summary>
    ''' Saves pending changes before closing, then drops the shared reference to this form.
    ''' </summary>
    Private Sub FormWatchList_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        saveIfChanged()
        clsFormRef.FormWatchList = Nothing
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)

    End Sub
    Public Sub AssetSelectionNotificationHandler()
        refreshCurrentWatchList(True)
    End Sub
End Class
End Namespace
