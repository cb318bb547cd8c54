' Builds and drives the segment and asset list grid of the site navigator. LoadTagDataFromRow
' turns a segment or asset DataRow into a TagDataTreeList that carries ids, condition fields and
' images. loadSegmentAndAssetListDataset binds the "data" table to the grid and applies the
' "layout" table to its columns. It records column indexes in fields such as _colTag,
' _colItemImage and _colAssetName, paints images into cells, sorts, and reselects the current
' asset. The mouse, drag and double-click handlers read the tag object in a row to drive
' selection, the context menu, PDP import and tree navigation, so they depend on those column
' fields being set by a load first.
Imports System.IO
Imports AssetLocation
Imports eaCmdChange
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports belmemex.bll
Imports belmemex.db
Imports belmemex.dll
Imports belmemex.util
Imports BelteDor.extensions
Imports BelteDor.pdmBLLDiagnostics
Imports BelteDor.pdmFiles
Imports BelteDor.pdmInterfaces

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits BelmemexForm

    ''' <summary>
    '''   Fills a structure so that all asset and Segment Information can be kept together in a generic,
    ''' object type structure while the objects are being moved around within the tree.
    ''' </summary>
    ''' <param name="incoming_datarow"></param>
    ''' <param name="item_type"></param>
    ''' <returns></returns>
    Private Function LoadTagDataFromRow(incoming_datarow As DataRow, item_type As TagDataTreeList.itemTypes) As TagDataTreeList
        ' If item_type is neither segment nor asset, no Case matches and this empty object is
        ' returned. Any exception during filling returns a fresh empty object from the Catch
        ' instead, so callers never receive Nothing.
        Dim result As New TagDataTreeList
        Try
            Select Case item_type
                Case TagDataTreeList.itemTypes.segment
                    With result
                        .itemtype = item_type
                        ' CStr throws on DBNull, so a null in any of these columns sends the whole
                        ' call to the Catch. The uuid fields use ToString instead, which turns
                        ' DBNull into an empty string rather than failing.
                        .sg_db_site = CStr(incoming_datarow.Item("sg_db_site"))
                        .sg_db_id = CStr(incoming_datarow.Item("sg_db_id"))
                        .sg_type_code = CStr(incoming_datarow.Item("sg_type_code"))
                        .segment_uuid = incoming_datarow.Item("segment_uuid").ToString
                        .segment_site = CStr(incoming_datarow.Item("segment_site"))

                        .segment_name = CStr(incoming_datarow.Item("user_tag_ident"))

                        'Added asset record unknown id for EPDM-832
                        .ItemImage = getImageForSegmentAndAssetsItem(item_type, 0)
                        'Add drive image for segment row
                        .DriveImage = getImageforDrive(incoming_datarow)

                    End With
                'All of the assets that make up a segment are below, with the segment record itself being above
                Case TagDataTreeList.itemTypes.asset
                    With result
                        .itemtype = item_type
                        .asset_segmentsite = CStr(incoming_datarow.Item("segment_site"))
                        .asset_segment_uuid = incoming_datarow.Item("segment_uuid").ToString
                        .asset_org_site = CStr(incoming_datarow.Item("ais_asset_org_site"))

                        .name = CStr(incoming_datarow.Item("user_tag_ident"))
                        .asset_UUID = incoming_datarow.Item("asset_UUID").ToString
                        ' A missing model-created value is stored as "0" rather than left empty.
                        If incoming_datarow.Item("lc_model_created") Is DBNull.Value Then
                            .lc_model_created = CStr(0)
                        Else
                            .lc_model_created = CStr(incoming_datarow.Item("lc_model_created"))
                        End If

                        ' When the incoming row already carries both circuit and lc_user_as_tag,
                        ' they are read directly with nulls mapped to "". Otherwise a per-asset
                        ' query fetches them, which costs one database call per asset row.
                        If incoming_datarow.Table.Columns.Contains("circuit") And incoming_datarow.Table.Columns.Contains("lc_user_as_tag") Then
                            If incoming_datarow.Item("circuit") Is DBNull.Value Then
                                .circuit = ""
                            Else
                                .circuit = CStr(incoming_datarow.Item("circuit"))
                            End If
                            If incoming_datarow.Item("lc_user_as_tag") Is DBNull.Value Then
                                .lc_user_as_tag = ""
                            Else
                                .lc_user_as_tag = CStr(incoming_datarow.Item("lc_user_as_tag"))
                            End If
                        Else
                            ' Storing the lookup in UI.activeSelection.assetsList means building a
                            ' tag also replaces the active selection's asset list as a side
                            ' effect.
                            Dim assetDataset As DataSet = PdO.getAssetslist(incoming_datarow.Item("ais_asset_org_site"), incoming_datarow.Item("asset_UUID").ToString)
                            UI.activeSelection.assetsList = assetDataset
                            'default when multiple assets are at the same ID and UUID (possibly a systemic issue)
                            If assetDataset.Tables("asset").Rows.Count = 1 Then
                                If assetDataset.Tables("asset").Rows(0).Item("circuit") Is DBNull.Value Then
                                    .circuit = ""
                                Else
                                    .circuit = CStr(assetDataset.Tables("asset").Rows(0).Item("circuit"))
                                End If
                                If assetDataset.Tables("asset").Rows(0).Item("lc_user_as_tag") Is DBNull.Value Then
                                    .lc_user_as_tag = ""
                                Else
                                    .lc_user_as_tag = CStr(assetDataset.Tables("asset").Rows(0).Item("lc_user_as_tag"))
                                End If
                            End If
                        End If
                        ' These columns are not null-checked, so a DBNull in any of them makes the
                        ' function return an empty tag from the Catch.
                        .lc_color_code = CStr(incoming_datarow.Item("lc_color_code"))
                        .belmemex_health_name = CStr(incoming_datarow.Item("belmemex_health_name"))
                        .lc_health_level_id = CStr(incoming_datarow.Item("lc_health_level_id"))
                        .as_db_site = CStr(incoming_datarow.Item("as_db_site"))
                        .as_db_id = CStr(incoming_datarow.Item("as_db_id"))
                        .as_type_code = CStr(incoming_datarow.Item("as_type_code"))
                        'added for aa info in Asset List
                        .lc_aa_local_as = CStr(incoming_datarow.Item("lc_aa_local_as"))
                        .lc_aa_tmp_id = CStr(incoming_datarow.Item("lc_aa_tmp_id"))
                        ' Add belmemex_as_type_id for loading relscore children
                        .belmemex_as_type_id = CStr(incoming_datarow.Item("belmemex_as_type_id"))
                        ' Keeps an integer form of the same RGB string alongside the text form in
                        ' lc_color_code.
                        .Int_lc_color_code = _util.convertRGBStringToInteger(CStr(incoming_datarow.Item("lc_color_code")))

                        'Added asset record based on asset condition - EPDM-832
                        .ItemImage = getImageForSegmentAndAssetsItem(item_type, CShort(incoming_datarow.Item("lc_health_level_id")))

                        'Add drive image for asset row
                        .DriveImage = getImageforDrive(incoming_datarow)

                    End With
            End Select

            Return result
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return New TagDataTreeList
        End Try
    End Function

    ''' <summary>
    ''' Binds the grid to the "data" table and configures columns from the "layout" table. It then
    ''' sets row images, applies layout widths, sorts by item type and the last sorted column, and
    ''' finally reselects the current asset if one is active.
    ''' </summary>
    Private Sub loadSegmentAndAssetListDataset()
        ' The recordsets depend on the order location of the items from the Asset_list_layout query.

        Dim rowDef As DataRow

        fpsSegmentsAndAssets.SetCursor(FarPoint.Win.Spread.CursorType.Normal, Cursors.Arrow)
        _ssAssetList.ColumnHeaderVisible = True
        ' Clearing DataSource before assigning it forces the grid to rebind, even when the same
        ' table object is assigned again.
        _ssAssetList.DataSource = Nothing
        _ssAssetList.DataSource = _dsSegmentAndAssetList.Tables("data")
        ' With auto-generation off, column captions, visibility and alignment come only from the
        ' layout rows below.
        _ssAssetList.AutoGenerateColumns = False

        ' Layout rows are processed in ascending OrderSeq, and OrderSeq is used directly as the
        ' zero-based grid column index. It must therefore stay within the column count of the
        ' bound table.
        Dim layoutRows As DataRow() = _dsSegmentAndAssetList.Tables("layout").Select("", "OrderSeq Asc")
        Dim orderSeq As Short

        ' Set the column name arrangement
        For Each rowDef In layoutRows

            'for each column in the grid
            orderSeq = CShort(rowDef.Item("OrderSeq"))

            ' set things from the layout table in the db ()
            _ssAssetList.Columns(orderSeq).DataField = CStr(rowDef.Item("DataColumnName"))
            _ssAssetList.Columns(orderSeq).Label = CStr(rowDef.Item("DisplayName"))
            _ssAssetList.Columns(orderSeq).Visible = CBool(rowDef.Item("IsShowing"))

            ' Alignment text is matched exactly in lower case; any other value leaves the column's
            ' alignment unchanged.
            Select Case rowDef.Item("VerticleAlignment").ToString
                Case "top"
                    _ssAssetList.Columns(orderSeq).VerticalAlignment = CellVerticalAlignment.Top
                Case "bottom"
                    _ssAssetList.Columns(orderSeq).VerticalAlignment = CellVerticalAlignment.Bottom
                Case "center"
                    _ssAssetList.Columns(orderSeq).VerticalAlignment = CellVerticalAlignment.Center
                Case "general"
                    _ssAssetList.Columns(orderSeq).VerticalAlignment = CellVerticalAlignment.General
                Case Else
            End Select

            Select Case rowDef.Item("HorizontalAlignment").ToString
                Case "left"
                    _ssAssetList.Columns(orderSeq).HorizontalAlignment = CellHorizontalAlignment.Left
                Case "right"
                    _ssAssetList.Columns(orderSeq).HorizontalAlignment = CellHorizontalAlignment.Right
                Case "center"
                    _ssAssetList.Columns(orderSeq).HorizontalAlignment = CellHorizontalAlignment.Center
                Case "general"
                    _ssAssetList.Columns(orderSeq).HorizontalAlignment = CellHorizontalAlignment.General
                Case Else
            End Select

            'If there is configuration code for the specific column expand upon this!

            Select Case rowDef.Item("DataColumnName").ToString
                Case "ItemImage"
                    _colItemImage = orderSeq
                Case "DriveImage"
                    _colDriveImage = orderSeq
                Case "ItemType"
                    _colItemType = orderSeq
                Case "Condition"
                    _colConditionCaption = orderSeq
                Case "AssetName"
                    _colAssetName = orderSeq
                Case "ImageIndex"
                    _colItemImageIndex = orderSeq
                Case "AssetType"
                    _colAssetType = orderSeq
                Case "ItemID"
                    ' The ItemID column is fixed at 60 pixels and centred.
                    With _ssAssetList.Columns(orderSeq)
                        .Width = 60
                        .Resizable = False
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center
                    End With
                    _colItemID = CShort(orderSeq)
                    If _ssAssetList.DataAutoSizeColumns Then
                    End If
                Case "Tag"
                    _colTag = orderSeq
                Case "AssetLocation"
                    _colAssetLocation = orderSeq
            End Select
        Next

        'Adds the asset image to the structure for display.  At this point the Tag is renamed to "Data".
        'Since the tag structure is already built up with images for the search results that works!

        Dim rowDefData As DataRow
        Dim rowCounter As Short = 0
        ' Each cell is addressed by the row's ItemID value, not by loop position. Images therefore
        ' land on the right row only when ItemID equals that row's index in the grid, and the
        ' AssetName order of this loop has no effect on placement.
        For Each rowDefData In _dsSegmentAndAssetList.Tables("data").Select("", "AssetName Asc")

            With _ssAssetList.Cells(rowDefData.Item("ItemID"), _colItemImage)
                .CellType = New GeneralCellType
                ' The tag column holds the row's TagDataTreeList, read late-bound. A Nothing image
                ' leaves a plain GeneralCellType with no background picture.
                If rowDefData.Item("tag").ItemImage IsNot Nothing Then
                    Dim itemImage As Image = rowDefData.Item("tag").ItemImage
                    DirectCast(.CellType, GeneralCellType).BackgroundImage = New FarPoint.Win.Picture(itemImage)
                End If
            End With

            With _ssAssetList.Cells(rowDefData.Item("ItemID"), _colDriveImage)
                .CellType = New GeneralCellType
                If rowDefData.Item("tag").DriveImage IsNot Nothing Then
                    Dim driveImage As Image = rowDefData.Item("tag").DriveImage
                    DirectCast(.CellType, GeneralCellType).BackgroundImage = New FarPoint.Win.Picture(driveImage)
                End If
            End With

        Next

        ' The item image column is fixed at 24 pixels; the drive image column keeps its width but
        ' is also locked against resizing.
        With _ssAssetList.Columns(_colItemImage)
            .Width = 24
            .Resizable = False
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With

        With _ssAssetList.Columns(_colDriveImage)
            .Resizable = False
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With

        _ssAssetList.RowHeaderVisible = False
        _ssAssetList.RowHeaderColumnCount = 0

        'reset ISM AUTO SORT WHEN POPULATING FROM DATABASE
        _ssAssetList.Columns(-1).AllowAutoSort = True
        ' Auto sort is enabled column by column so that header clicks sort rows and raise
        ' AutoSortedColumn, which clears the selection.
        For orderSeq = 0 To _ssAssetList.Columns.Count - 1
            _ssAssetList.Columns(orderSeq).AllowAutoSort = True
        Next

        ' Auto size all of the columns and then force the user spanned columns
        If _ssAssetList.DataAutoSizeColumns = True Then
            _ssAssetList.DataAutoSizeColumns = False
            ' Set the column width column width based upon the defined in the Asset_list_layout table in the DB ()
            For Each rowDef In layoutRows
                orderSeq = CShort(rowDef.Item("OrderSeq"))
                Dim def_width As Integer = CInt(rowDef.Item("defColumnWidth"))
                If def_width > 0 Then
                    If _ssAssetList.Columns(orderSeq).Width < rowDef.Item("defColumnWidth") Then
                        _ssAssetList.Columns(orderSeq).Width = rowDef.Item("defColumnWidth")
                    End If
                End If
            Next
            'clear selections
            clearAssetListSelection()
        End If

        ' EPDM-348 Default sort order of the assets
        Dim reverseSort As Boolean = False
        ' Each flag is True only when its recorded indicator is Ascending, and it is passed as the
        ' direction argument of that key's SortInfo.
        If _lastSortedDirectionItemImage = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then reverseSort = True


        ' EPDM-1446 add sort direction 
        Dim reverseSort2 As Boolean = False
        If _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then reverseSort2 = True

        ' -1 means no column has been sorted yet, so asset name becomes the default secondary key.
        If _colLastSortedColumn = -1 Then
            _colLastSortedColumn = _colAssetName
        End If

        ' EPDM-742 add seconary sort to the grid asset types grouped together and asset name sorted within type

        Dim infoArray As ArrayList = New ArrayList()
        ' The primary key is item type and the secondary key is the last sorted column, so rows of
        ' one type stay grouped and are ordered within the group.
        infoArray.Add(New SortInfo(_colItemType, reverseSort))

        infoArray.Add(New SortInfo(_colLastSortedColumn, reverseSort2))

        Dim infoArraySorted() As SortInfo = infoArray.ToArray(GetType(SortInfo))

        ' Sorts every row starting at row 0, after the images have already been placed by ItemID.
        _ssAssetList.SortRows(0, _ssAssetList.RowCount, infoArraySorted)

        _ssAssetList.Columns.Default.ShowSortIndicator = True
        _ssAssetList.Columns(_colAssetName).ShowSortIndicator = True

        ' The current asset is reselected only when the active selection's node type reads
        ' "asset".
        If UI.activeselection.nodeType IsNot Nothing Then
            If UI.activeselection.nodeType.ToString = "asset" Then
                selectCurrentAsset()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans rows in order for the first tag matching both _currentAssetUUID and
    ''' _currentAssetOrgSite, selects that single row, and stops. With no match, the list stays
    ''' cleared. In both cases updateSelectionCount then refreshes the count.
    ''' </summary>
    Private Sub selectCurrentAsset()
        Try

            clearAssetListSelection()
            Dim rwAsset As Short
            For rwAsset = 0 To _ssAssetList.RowCount - 1
                If CBool(_ssAssetList.Cells(rwAsset, _colTag).Value.asset_UUID = _currentAssetUUID And _ssAssetList.Cells(rwAsset, _colTag).Value.asset_org_site = _currentAssetOrgSite) Then
                    clearAssetListSelection()
                    selectAssetsInList(rwAsset, 1, -1, -1)
                    Exit For
                End If
            Next rwAsset
            updateSelectionCount()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Function FullPathLocation(file_name As String) As String
        ' Path.Combine returns file_name unchanged when it is already a rooted path, so only
        ' relative names are placed under the assembly folder.
        Return Path.Combine(_assemblyLocation, file_name)
    End Function

    ''' <summary>
    ''' Segments map to image 1. Assets map rank 5, 4, 3 and 2 to images 3, 4, 5 and 6, and any
    ''' other rank to image 7. An unrecognised item_type returns Nothing, as does any failure
    ''' reaching the Catch.
    ''' </summary>
    Private Function getImageForSegmentAndAssetsItem(item_type As TagDataTreeList.itemTypes, rank As Short) As Image
        Try
            Dim bmp As Image = Nothing
            Select Case item_type
                Case TagDataTreeList.itemTypes.segment
                    bmp = ImageListTree.Images(1)
                Case TagDataTreeList.itemTypes.asset
                    Select Case rank
                        Case 5
                            bmp = ImageListTree.Images(3)
                        Case 4
                            bmp = ImageListTree.Images(4)
                        Case 3
                            bmp = ImageListTree.Images(5)
                        Case 2
                            bmp = ImageListTree.Images(6)
                        Case Else
                            'unknow condition
                            bmp = ImageListTree.Images(7)
                    End Select
            End Select
            Return bmp
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' DriveEnabled is read late-bound from whatever object is passed. True gives image 8 and False
    ''' gives Nothing; if the member cannot be read, the error is shown and Nothing is returned.
    ''' </summary>
    Private Function getImageforDrive(o As Object) As Image
        Try
            Dim bmp As Image = Nothing
            If o.DriveEnabled Then
                bmp = ImageListTree.Images(8)
            End If
            Return bmp
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' A header sort reorders rows, so the selection is cleared instead of being left on rows that
    ''' now hold other items.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_Event_AutoSortedColumn(sender As Object, e As FarPoint.Win.Spread.AutoSortedColumnEventArgs)
        Try

            clearAssetListSelection()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub fpsSegmentsAndAssets_Event_MouseLeave(sender As Object, e As System.EventArgs)

        ' Setting both trackers to -1 and blanking the text means the next hover starts fresh and
        ' no stale tooltip stays on the grid.
        _listTooltipMouseMoveRow = -1
        _listTooltipCurrentRow = -1

        ToolTip1.SetToolTip(fpsSegmentsAndAssets, String.Empty)

    End Sub
    ''' <summary>
    ''' Right-click hit-tests the pixel against viewport 0,0. A header or empty area yields a
    ''' negative row, and a row with no tag also clears the menu. Otherwise only the clicked row is
    ''' selected.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_Event_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim myCell As FarPoint.Win.Spread.Model.CellRange = fpsSegmentsAndAssets.GetCellFromPixel(0, 0, e.X, e.Y)
                Dim _currentRow As Integer = myCell.Row
                If _currentRow < 0 Then
                    ClearRightClickMenu()
                    Exit Sub
                End If
                Dim atd As TagDataTreeList = getActiveTagFromRow(CType(_currentRow, Short))

                If atd Is Nothing Then
                    ClearRightClickMenu()
                    Exit Sub
                End If
                'get current object and select it
                clearAssetListSelection()
                ' Select the row in the asset list selection control ... this will force a UI.activeselection set

                selectAssetsInList(_currentRow, 1, -1, -1)
                ' The selection handler is called directly with Nothing arguments so that the
                ' active selection is updated before the menu is chosen. That handler must
                ' tolerate null sender and event arguments.
                fpsSegmentsAndAssets_Event_SelectionChanged(Nothing, Nothing)

                'set the menu by selection
                Select Case atd.itemtype
                    'for each type segment asset component
                    Case TagDataTreeList.itemTypes.asset 'asset
                        ' Only asset rows set a menu here; a right-clicked segment row is selected
                        ' but gets no menu from this handler.
                        SetAssetRightClickMenu()
                End Select

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Drag and drop a file from the desktop
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub fpsSegmentsAndAssets_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        ' Every dropped path must end in ".pdp", compared in lower case. A single mismatch shows a
        ' message and aborts the whole drop, so nothing is imported.
        Dim theFiles As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        ' check if all files are compatible, exit the import if one isn't 
        For Each p As String In theFiles
            If Not p.ToLower.EndsWith(".pdp") Then
                MessageBox.Show(MultiLang.Translate("Please select a PDP file"), MultiLang.Translate("File mismatch"))
                Exit Sub
            End If
        Next

        _assetInterface.importPDPFromDrag(theFiles)
    End Sub

    Private Sub fpsSegmentsAndAssets_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)
        ' Only file drops are offered the Copy effect; any other data leaves Effect unchanged.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
    Private Sub fpsSegmentsAndAssets_Event_MouseEnter(sender As Object, e As System.EventArgs)
        ' Resetting the row tracker on entry makes the first hover over any row count as a new row
        ' for the tooltip.
        _listTooltipCurrentRow = -1
    End Sub
    ' unitize : bring the segment/asset selected up the tree
    Private Sub fpsSegmentsAndAssets_Event_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        ' Uses the first selected range's row rather than the clicked cell, and only segment rows
        ' act. Double-clicking an asset does nothing here. An empty selection or a missing tag
        ' throws into the outer Catch.
        Try

            ' prevent double click action on header row
            If e.ColumnHeader Then
                e.Cancel = True
                Exit Sub
            End If

            'get selections
            Dim rng As CellRange() = _ssAssetList.GetSelections()
            Dim atd As TagDataTreeList = getActiveTagFromRow(CType(rng(0).Row, Short))
            Select Case atd.itemtype
                Case TagDataTreeList.itemTypes.segment
                    Try
                        ' The tree node is looked up from the active selection's segment, not from
                        ' the clicked row's tag. If it is not found, the inner Catch absorbs the
                        ' error so that UpdateSelection below still runs.
                        Dim node As TreeNode = FindSegmentInTree(UI.activeSelection.segment.segment_site, UI.activeSelection.segment.segment_uuid)
                        If Not node.IsSelected Then TreeViewSegment.SelectedNode = node
                    Catch ex As Exception
                        Debug.DisplayError(ex, "")
                    End Try
                    clearAssetListSelection()
                    ' Pushes a segment-level selection using the active segment's site and uuid,
                    ' after the list selection has been cleared.
                    UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, UI.activeSelection.segment.segment_site, UI.activeSelection.segment.segment_uuid, "0000000000000000", "", "", "", "", "")
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub


End Class
End Namespace
