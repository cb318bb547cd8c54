' Holds the watch-list persistence routines of the form: saving item edits, adding a new or copied
' list, editing and reverting summary fields, marking a list deleted, a few confirmation prompts,
' and building an asset summary as rich text. The selected list lives in _selectedWatchListDS as
' the first row of q_belmemex_watch_list, whose data_value column carries the items dataset
' serialized with GetXml. Pending summary values sit in the _tmp fields; after a successful post,
' AddList copies them into the _wl fields, and SummaryChangeNotSaved uses the _wl fields to undo
' in-memory summary edits. Every server write goes through PdO.PostWatchListChanges with the
' active site code.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.assets.data
Imports belmemex.interfaces
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm


#Region "Database"

    ''' <summary>
    ''' Saves the item set of the selected list, but only when the selected tree node is a MyList
    ''' entry. A null SelectedNode throws and is reported by the outer catch.
    ''' </summary>
    Public Sub WatchList_DB_UpdateListItems()
        Try
            If TreeViewLeft.SelectedNode.IsSelected Then
                If _selectedWLTreeViewTag.treetype = selectedTreeItemTypes.MyList Then
                    Cursor = Cursors.WaitCursor
                    If _isWLItemsChanged = True Then
                        ' The order sequence is renumbered only when items were flagged as
                        ' changed; otherwise the stored order is serialized as it stands.
                        Update_OrderSeqInDataset(_selectedWatchlistItemsDS)
                    End If
                    ' Accepting changes before writing data_value leaves the row Modified by that
                    ' single assignment, so the post carries the new item XML.
                    _selectedWatchListDS.AcceptChanges()
                    _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0).Item("data_value") = _selectedWatchlistItemsDS.GetXml

                    Try
                        ' When the post returns False, no message is shown and the changed and
                        ' added flags stay set, so the list still counts as unsaved.
                        If PdO.PostWatchListChanges(_selectedWatchListDS, UI.activeSelection.site.site_code) = True Then
                            _selectedWatchListDS.AcceptChanges()
                            listChanged(False)
                            _selectedWLItemsAdded = False
                        End If
                    Catch ex As Exception
                        ' Only failures thrown by the post land here; errors before it reach the
                        ' outer catch, which has its own message.
                        MessageBox.Show(MultiLang.Translate("Couldn't save new WatchList to DataBase."))
                    End Try
                Else
                    MessageBox.Show(MultiLang.Translate("Please Select a WatchList to save."))
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please Select a WatchList to save."))
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Couldn't save new WatchList."))
        End Try
        ' Sits outside the Try, so the cursor is restored after either catch as well.
        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Builds and posts a new list row from the _tmp fields. The result only reports whether an
    ''' exception occurred; the post's own result decides whether the selected dataset and the _wl
    ''' fields are replaced.
    ''' </summary>
    Private Function WatchList_DB_AddList(Optional is_copied As Boolean = False) As Boolean
        Cursor.Current = Cursors.WaitCursor
        Dim temp_ds As New DataSet

        Try
            ' The template is fetched once. A new list's item dataset is built empty from
            ' WatchList.xsd beside the assembly; a copied list takes the current items.
            If _watchListTemplateDS.Tables.Count <= 0 Then _watchListTemplateDS = PdO.getWatchListTemplate
            If Not is_copied Then
                temp_ds.ReadXmlSchema(IO.Path.Combine(_assemblyLocation, "Req", "WatchList.xsd"))
            Else
                temp_ds = _selectedWatchlistItemsDS.Copy
            End If
            temp_ds.AcceptChanges()
            ' Clears rows left in the first template table by an earlier add, so that table holds
            ' only the row built below.
            _watchListTemplateDS.Tables(0).Clear()

            Dim newrow As DataRow = _watchListTemplateDS.Tables("q_belmemex_watch_list").NewRow
            newrow.Item("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid
            newrow.Item("watch_list_id") = "0" 'just so it's not null, it gets set on the server
            ' CDate parses the text under the current culture; unparsable text throws, and the
            ' method returns False.
            Dim aDate As Date = CDate(_tmpDateCreated)
            ' Format "s" yields yyyy-MM-ddTHH:mm:ss with no offset suffix, so the stored value is
            ' UTC without a zone marker.
            newrow.Item("gmt_created") = aDate.ToUniversalTime.ToString("s") 'convert to zulu
            newrow.Item("name") = _tmpName
            newrow.Item("Is_Shared") = _tmpIsShared
            newrow.Item("site_code") = _tmpSiteCode
            newrow.Item("description") = _tmpDescription
            newrow.Item("data_value") = temp_ds.GetXml
            _watchListTemplateDS.Tables("q_belmemex_watch_list").Rows.Add(newrow)

            If PdO.PostWatchListChanges(_watchListTemplateDS, UI.activeSelection.site.site_code) = True Then
                _newWatchListName = _tmpName.Trim
                _watchListTemplateDS.AcceptChanges()
                ' The posted template becomes the selected list, with all rows Unchanged, so later
                ' item saves update this new row.
                _selectedWatchListDS = _watchListTemplateDS.Copy
                _selectedWatchListDS.AcceptChanges()

                ' Committed summary values are taken from the pending ones only after a successful
                ' post; on failure the _wl fields keep the previous list's values.
                _wlDateCreated = _tmpDateCreated
                _wlName = _tmpName
                _wlIsShared = _tmpIsShared
                _wlSiteCode = _tmpSiteCode
                _wlSiteName = _tmpSiteName
                _wlDescription = _tmpDescription
                _wlCreatorName = _tmpCreatorName
            End If

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the pending summary into the selected row and the tree tag in memory only; nothing is
    ''' posted here. With no row, or on an exception, it shows the failure prompt and returns the
    ''' default False.
    ''' </summary>
    Private Function WatchList_DB_EditList() As Boolean
        Try
            If _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows.Count = 0 Then
                Prompt_SummaryEditFailed()
            Else
                With _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0)
                    .Item("watch_list_name") = _tmpName.Trim
                    .Item("Is_Shared") = _tmpIsShared
                    .Item("description") = _tmpDescription.ToString.Trim
                End With
                'updates the dataset in TreeVIewLeft w/the new values
                _selectedWLTreeViewTag.row = _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0)
                ' True tells the caller the in-memory row now carries the edited summary.
                Return True
            End If
        Catch ex As Exception
            Prompt_SummaryEditFailed()
        End Try
    End Function

    ''' <summary>
    ''' Undoes in-memory summary edits by copying the committed _wl values back into the tree tag
    ''' row and the node text. It returns False if the tag row or the selected node is missing.
    ''' </summary>
    Private Function WatchList_SummaryChangeNotSaved() As Boolean
        Try
            _selectedWLTreeViewTag.row.Item("watch_list_name") = _wlName.ToString.Trim
            _selectedWLTreeViewTag.row.Item("Is_Shared") = _wlIsShared
            _selectedWLTreeViewTag.row.Item("description") = _wlDescription.ToString.Trim
            TreeViewLeft.SelectedNode.Text = _wlName
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes by setting rstat_type_code to 0 on the selected row and posting, instead of removing
    ''' the row. It returns True after a Yes, whatever the post returned, and False after a No. When
    ''' the node is not selected, or an exception occurs, it returns the default False.
    ''' </summary>
    Private Function WatchList_DB_RemoveList() As Boolean
        Try
            If TreeViewLeft.SelectedNode.IsSelected Then

                ' The prompt repeats the current summary text under the question, so the user sees
                ' which list will be deleted.
                Dim message As String = MultiLang.Translate("Do you want to delete the selected watch list?") & _
                                         ControlChars.Cr & ControlChars.Cr
                message &= MultiLang.TranslateFormat("Summary - {0}{1}", ControlChars.Cr, rtfSummary.Text)


                If MessageBox.Show(message, MultiLang.Translate("Confirm Delete"), _
                MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    'update the watchlist dataset in _selectedWatchListDS
                    If _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows.Count > 0 Then
                        _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0).Item("rstat_type_code") = 0
                    End If

                    If PdO.PostWatchListChanges(_selectedWatchListDS, UI.activeSelection.site.site_code) = True Then
                        ' Changes are accepted only on a successful post; after a failed post the
                        ' status change stays pending in the dataset.
                        _selectedWatchListDS.AcceptChanges()
                    End If
                    Return True
                End If
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to delete the WatchList."))
        End Try
        ' Reached only when no Return ran (node not selected, or an exception), and moves the
        ' selection back to the MyList root node.
        TreeViewLeft.SelectedNode = _myListTreeNode
    End Function
#End Region

    Private Sub Prompt_SummaryEditFailed()
        MessageBox.Show(MultiLang.Translate("Edit watch list failed."), MultiLang.Translate("Edit Failed?"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Both save prompts read SelectedNode.Text, so a null selection throws to the caller; they
    ''' return True only for Yes.
    ''' </summary>
    Private Function Prompt_performSaveWatchListBeforeFunction() As Boolean
        If MessageBox.Show(MultiLang.TranslateFormat("Do you want to Save WatchList {0}?", TreeViewLeft.SelectedNode.Text), MultiLang.Translate("Save Changes?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This variant tells the user that saving is required before the requested action can go on.
    ''' </summary>
    Private Function Prompt_performSaveWatchListBeforeChange() As Boolean
        If MessageBox.Show((MultiLang.TranslateFormat("Changes must be saved before performing this function. {0}Do you want to Save WatchList {1}?", ControlChars.Cr, TreeViewLeft.SelectedNode.Text)), MultiLang.Translate("Save Changes?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces the caller's box through ByRef with a new RichTextBox and fills it from the first
    ''' row only: each field is a bold label, a regular value, then a line break. An empty array or
    ''' a missing column throws, and the caller then receives a fresh empty box with any partial
    ''' text dropped.
    ''' </summary>
    Private Sub getRTFAssetSummary(ByVal incoming_datarows() As DataRow, ByVal temp_tag_data As TagDataTreeList, ByRef rich_text_box As RichTextBox)
        Try
            rich_text_box = New RichTextBox

            formattingRTFString(rich_text_box, MultiLang.Translate("Order Position : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("OrderSeq").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Type : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("AssetType").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("AssetName").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Last Emax Test Taken : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("LastEmaxTestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Last MCE Test Taken  : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("LastMCETestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Current Health : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("Health").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr
            ' Side effect: the item count is refreshed from the sheet row count, and only if every
            ' field above was read without error.
            _wlItemCount = _sheetView.Rows.Count

            formattingRTFString(rich_text_box, MultiLang.Translate("Date Health Level Changed : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("LastHealthLevelChange").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Criticality : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, incoming_datarows(0).Item("Criticality").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= ControlChars.Cr

            formattingRTFString(rich_text_box, MultiLang.Translate("Location : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Bold)
            ' The location line is not taken from the data row; it is resolved from the tag's
            ' segment site and segment UUID.
            Dim display_path As String = General.GetPathForDisplay(PdO, temp_tag_data.asset_segmentsite, temp_tag_data.asset_segment_uuid)
            formattingRTFString(rich_text_box, display_path.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, Drawing.FontStyle.Regular)
        Catch ex As Exception

            rich_text_box = New RichTextBox
        End Try
    End Sub

End Class
End Namespace
