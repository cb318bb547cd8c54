' Builds a stripped-down copy of the test history spreadsheet selection for use as a drag-and-drop
' report item, and reacts to outside notices about asset changes. SetDragDropSpread reads the
' selections on _memberSpreadSender and classifies them as whole-row, whole-column or block
' ranges. CopySelectedSpreadsheetLayout then builds the rows, with the row header labels as column
' 0. AddColumnsToSheet appends every original column, and the two Remove methods delete whatever
' was left hidden. Each remaining row's RowTag becomes one row in the DataSet from
' CreatDragDropRowDataSet. The spread, that dataset, a reference descriptor and an id are stored
' together on _ui.activeSelection.ReportItems_DragDrop.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports BelteDor
Imports ZenroLin
Imports belmemexVB
Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
    Inherits BelmemexForm

#Region "OutsideAssetChanges"

    ''' <summary>
    ''' Set ui variables to respond correctly to an outside event selection
    ''' </summary>
    ''' <param name="drag_item_id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetDragDropSpread(Optional ByRef drag_item_id As String = "") As Boolean
        ' Any exception lands in the Catch and returns False, so the drag-drop fields assigned
        ' near the end are left untouched unless every earlier step succeeded.
        Try
            Dim new_sp_spread As New FpSpread
            Dim spread_dataset As DataSet
            Dim current_row As Row
            Dim rt As RowTag = Nothing
            Dim cra As CellRange()
            Dim cr As CellRange
            Dim lrow As Integer
            Dim full_select_flag As Boolean = False
            Dim col_header_flag As Boolean = False
            Dim block_select_flag As Boolean = False
            Dim selected_row_count As Integer = 0
            Dim selected_block_column_count As Integer = 0
            Dim visible_row_header_count As Integer = 0
            Dim visible_block_column_count As Integer = 0

            ' With no source spread there is nothing to copy, so the drag-drop state stays as it
            ' was.
            If _memberSpreadSender Is Nothing Then Return False

            'analyze selection:
            'ROWS, COLUMNS, or BLOCK

            cra = _memberSpreadSender.activeSheet.GetSelections
            ' The HeaderInfo test reads rt.rowType before the null check because And does not
            ' short-circuit, so a row with no tag raises inside the inner Try and is skipped by
            ' its empty Catch.
            For lrow = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                rt = _memberSpreadSender.Sheets(0).Rows(lrow).tag
                Try
                    If rt.rowType = RowType.HeaderInfo And rt IsNot Nothing Then
                        selected_row_count += 1
                        visible_row_header_count += 1
                    End If
                Catch ex As Exception

                End Try

            Next
            ' FarPoint reports -1 for both Column and ColumnCount when whole rows are selected,
            ' and -1 for Row and RowCount when whole columns are selected; any other range is
            ' treated as a block, and these three flags pick the visibility rules used by the copy
            ' methods.
            For Each cr In cra
                If cr.Column = -1 And cr.ColumnCount = -1 Then
                    full_select_flag = True
                    For lrow = cr.Row To cr.Row + cr.RowCount - 1
                        rt = _memberSpreadSender.ActiveSheet.Rows(lrow).Tag
                        If rt IsNot Nothing AndAlso rt.rowType <> 0 Then
                            selected_row_count += 1
                        End If
                    Next
                    Continue For
                End If

                If cr.Row = -1 And cr.RowCount = -1 Then
                    col_header_flag = True
                    selected_block_column_count += cr.ColumnCount

                    Continue For
                End If
                If _memberSpreadSender.ActiveSheet.GetSelection(0) Is Nothing Then
                Else
                    block_select_flag = True
                    visible_block_column_count += cr.ColumnCount
                    For lrow = cr.Row To cr.Row + cr.RowCount - 1
                        rt = _memberSpreadSender.ActiveSheet.Rows(lrow).Tag
                        If rt IsNot Nothing AndAlso rt.rowType <> 0 Then
                            visible_row_header_count += 1
                        End If
                    Next
                End If
            Next
            If Not full_select_flag Then
                selected_row_count = 0
                For lrow = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                    If _memberSpreadSender.Sheets(0).Rows(lrow).Visible Then
                        selected_row_count += 1
                    End If
                Next

            End If
            If Not col_header_flag Then
                selected_block_column_count = 0
                For lrow = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
                    If _memberSpreadSender.Sheets(0).Columns(lrow).Visible Then
                        selected_block_column_count += 1
                    End If
                Next
            End If
            If Not full_select_flag And Not col_header_flag And block_select_flag Then
                selected_row_count = visible_row_header_count
                selected_block_column_count = visible_block_column_count
            End If

            ' Passing full_select_flag as only_selected_rows means that, when any whole rows are
            ' selected, just those rows plus the visible HeaderInfo rows survive;
            ' block_select_flag applies the same rule to every selected range.
            new_sp_spread = CopySelectedSpreadsheetLayout(_memberSpreadSender, True, False, full_select_flag, block_select_flag)
            ' This must run after the row copy, because it walks the new sheet's row count and
            ' appends the original columns after the row header column already created there.
            AddColumnsToSheet(new_sp_spread, _memberSpreadSender, col_header_flag, block_select_flag)
            ' Removal comes last because the earlier steps only mark rows and columns hidden;
            ' after these two calls the copy holds just the chosen cross section.
            RemoveNonVisibleColumns(new_sp_spread)
            RemoveNonVisibleRows(new_sp_spread)

            ' The id is built from the current time in the culture's short time format, so two
            ' drags made within the same minute get the same id.
            drag_item_id = "TestHistorySpread_" & Now.ToShortTimeString

            ' If the selected tab's Tag is Nothing or has another type, reading tp's fields or the
            ' cast throws, and the whole function returns False.
            Dim tp As belmemexTechSummaryAttribs = CType(_rightTabControl.SelectedTab.Tag, belmemexTechSummaryAttribs)
            Dim refType As New BelmemexRefType
            refType.ObjectID = "300000"
            refType.SiteID = _assetOrgSiteVal
            refType.AssetUUID = asset_UUID
            refType.TestTypeID = tp.test_type_id
            refType.GMTEvent = ""
            refType.SectionID = tp.belmemex_as_sect_id
            refType.ComponentID = "AssetManager"
            refType.ObjectType = "spread"
            refType.DisplayEventType = _assetName
            refType.TestName = tp.test_name
            refType.SectionName = tp.belmemex_as_sect_name
            ' The dataset rows are added in the copied spread's row order, so they line up with
            ' its rows, except that a row whose Tag is Nothing throws in AddRowToDragDropDataSet
            ' and is dropped by the empty Catch below.
            spread_dataset = CreatDragDropRowDataSet()

            For Each current_row In new_sp_spread.ActiveSheet.Rows
                Try
                    If current_row.Visible = True Then
                        AddRowToDragDropDataSet(spread_dataset, current_row.Tag)
                    End If
                Catch ex As Exception

                End Try

            Next

            ' These four assignments publish the result together and are reached only after the
            ' copy and the dataset were built without error.
            _ui.activeselection.reportitems_dragdrop.Spread = new_sp_spread
            _ui.activeselection.reportitems_dragdrop.dragitemslist = refType
            _ui.activeSelection.ReportItems_DragDrop.DragItemID = drag_item_id

            _ui.activeSelection.ReportItems_DragDrop.SpreadInfo = spread_dataset

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Create a plain copy of the testhistory spread to 
    ''' prepare drag drop report items
    ''' </summary>
    ''' <param name="orig_fp_spread"></param>
    ''' <returns>A plain copy of the test history spread</returns>
    ''' <remarks></remarks>
    Private Function CopySelectedSpreadsheetLayout(ByRef orig_fp_spread As FpSpread, copy_row_header As Boolean, ByRef col_header As Boolean, only_selected_rows As Boolean, block_selection As Boolean) As FpSpread
        ' Row visibility follows one of three rules. In whole-row or block mode, every row starts
        ' hidden except HeaderInfo rows, which keep their original visibility, and then the
        ' selected ranges reveal their rows. Otherwise the original visibility is copied as is.
        ' Example: with whole rows 3 to 5 selected, rows 3, 4 and 5 plus any visible HeaderInfo
        ' rows stay visible.
        Try
            Dim return_spread As New FpSpread()
            Dim new_sheetview As SheetView
            Dim current_sheet As SheetView

            new_sheetview = New SheetView
            return_spread.Name = "c" & orig_fp_spread.Name
            current_sheet = orig_fp_spread.ActiveSheet
            return_spread.Sheets.Add(new_sheetview)
            ' The new sheet keeps the original row indexes, so each loop can address the same lrow
            ' in both sheets and copy the Tag across unchanged.
            new_sheetview.RowCount = current_sheet.RowCount
            If copy_row_header = False Then
                new_sheetview.ColumnCount = 0
            Else
                new_sheetview.ColumnCount = 1
            End If
            Dim lrow As Integer = 0

            For lrow = 0 To new_sheetview.RowCount - 1
                new_sheetview.Rows(lrow).VerticalAlignment = current_sheet.Rows(lrow).VerticalAlignment
                new_sheetview.Rows(lrow).HorizontalAlignment = current_sheet.Rows(lrow).HorizontalAlignment
                If only_selected_rows = True Then
                    Dim rt = CType(current_sheet.Rows(lrow).Tag, RowTag)
                    If rt IsNot Nothing Then
                        If rt.rowType = RowType.HeaderInfo Then
                            new_sheetview.Rows(lrow).Visible = current_sheet.Rows(lrow).Visible
                        Else
                            new_sheetview.Rows(lrow).Visible = False
                        End If
                    Else
                        new_sheetview.Rows(lrow).Visible = False
                    End If
                ElseIf block_selection = True Then
                    Dim rt = CType(current_sheet.Rows(lrow).Tag, RowTag)

                    If rt IsNot Nothing Then
                        If rt.rowType = RowType.HeaderInfo Then
                            new_sheetview.Rows(lrow).Visible = current_sheet.Rows(lrow).Visible
                        Else
                            new_sheetview.Rows(lrow).Visible = False
                        End If
                    Else
                        new_sheetview.Rows(lrow).Visible = False
                    End If
                Else
                    new_sheetview.Rows(lrow).Visible = current_sheet.Rows(lrow).Visible
                End If

                new_sheetview.Rows(lrow).Height = current_sheet.Rows(lrow).Height
                new_sheetview.Rows(lrow).Tag = current_sheet.Rows(lrow).Tag
                If copy_row_header = True Then
                    new_sheetview.Cells(lrow, 0).Text = current_sheet.RowHeader.Rows(lrow).Label
                    new_sheetview.Cells(lrow, 0).VerticalAlignment = CellVerticalAlignment.Center
                    new_sheetview.Cells(lrow, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    ' Column-wide alignment and width are set once, on the first row; with zero
                    ' rows, column 0 keeps its defaults.
                    If lrow = 0 Then
                        new_sheetview.Columns(0).VerticalAlignment = CellVerticalAlignment.Center
                        new_sheetview.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
                        new_sheetview.Columns(0).Width = current_sheet.RowHeader.Columns(0).Width
                    End If
                End If
            Next

            Dim cra As CellRange()
            Dim cr As CellRange

            cra = orig_fp_spread.ActiveSheet.GetSelections

            'BLOCK BLOCK BLOCK
            If only_selected_rows Then
                For Each cr In cra

                    ' In whole-row mode only whole-row ranges reveal rows; block ranges in the
                    ' same selection add nothing here.
                    If cr.Column = -1 And cr.ColumnCount = -1 Then
                        For lrow = cr.Row To cr.Row + cr.RowCount - 1
                            new_sheetview.Rows(lrow).Visible = True
                        Next
                    End If
                Next

            ElseIf block_selection Then
                ' In block mode every range reveals its rows. A whole-column range has Row = -1
                ' and RowCount = -1, so its loop runs from -1 to -3 and does nothing.
                For Each cr In cra
                    For lrow = cr.Row To cr.Row + cr.RowCount - 1
                        new_sheetview.Rows(lrow).Visible = True
                    Next
                Next
            End If

            ' Both headers are hidden because the row labels now live in column 0 and the column
            ' header is never copied.
            new_sheetview.RowHeader.Visible = False
            new_sheetview.ColumnHeader.Visible = False

            Return return_spread

        Catch ex As Exception
            ' Exceptions pass up to SetDragDropSpread, whose Catch turns them into a False result.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copy the complete column apperance, Date, Test 1, Test 2 etc.
    ''' </summary>
    ''' <param name="new_sp_spread"></param>
    ''' <param name="orig_sp_spread"></param>
    ''' <remarks></remarks>
    Private Sub AddColumnsToSheet(ByRef new_sp_spread As FpSpread, ByVal orig_sp_spread As FpSpread, only_selected_columns As Boolean, block_selection As Boolean)
        ' lcol_new is the number of columns already in the new sheet, 1 when the row header was
        ' copied, so original column c lands at c + lcol_new (for example, original column 2
        ' becomes new column 3). In column or block mode all new columns start hidden, and the
        ' selected ranges then reveal them. When both flags are set, only whole-column ranges
        ' reveal columns.
        Try
            Dim new_sheet As SheetView
            Dim orig_sheet As SheetView
            Dim lcol, lrow, lcol_new As Integer
            Dim cra As CellRange()
            Dim cell_font As Font
            Dim cr As CellRange
            new_sheet = new_sp_spread.ActiveSheet
            orig_sheet = orig_sp_spread.ActiveSheet
            lcol_new = new_sheet.Columns.Count

            cra = orig_sp_spread.ActiveSheet.GetSelections

            For lcol = 0 To orig_sheet.Columns.Count - 1
                ' Columns are inserted one at a time at the end, so the loop index plus the offset
                ' always addresses the column just added.
                new_sheet.Columns.Add(lcol + lcol_new, 1)


                If only_selected_columns Then
                    new_sheet.Columns(lcol + lcol_new).Visible = False
                ElseIf block_selection Then
                    new_sheet.Columns(lcol + lcol_new).Visible = False
                Else
                    new_sheet.Columns(lcol + lcol_new).Visible = orig_sheet.Columns(lcol).Visible
                End If

                new_sheet.Columns(lcol + lcol_new).VerticalAlignment = orig_sheet.Columns(lcol).VerticalAlignment
                new_sheet.Columns(lcol + lcol_new).HorizontalAlignment = orig_sheet.Columns(lcol).HorizontalAlignment
                new_sheet.Columns(lcol + lcol_new).Width = orig_sheet.Columns(lcol).Width
                ' The loop runs over the new sheet's row count, which
                ' CopySelectedSpreadsheetLayout set equal to the original's, so every lrow exists
                ' in both sheets.
                For lrow = 0 To new_sheet.Rows.Count - 1
                    new_sheet.Cells(lrow, lcol + lcol_new).CellType = orig_sheet.Cells(lrow, lcol).CellType
                    new_sheet.Cells(lrow, lcol + lcol_new).ColumnSpan = orig_sheet.Cells(lrow, lcol).ColumnSpan
                    new_sheet.Cells(lrow, lcol + lcol_new).RowSpan = orig_sheet.Cells(lrow, lcol).RowSpan
                    new_sheet.Cells(lrow, lcol + lcol_new).BackColor = orig_sheet.Cells(lrow, lcol).BackColor
                    new_sheet.Cells(lrow, lcol + lcol_new).Border = orig_sheet.Cells(lrow, lcol).Border
                    ' A cell with no font of its own takes the sheet's default style font, so the
                    ' copy keeps the look without depending on the original sheet's defaults.
                    If orig_sheet.Cells(lrow, lcol).Font Is Nothing Then
                        cell_font = orig_sheet.DefaultStyle.Font
                    Else
                        cell_font = orig_sheet.Cells(lrow, lcol).Font
                    End If
                    new_sheet.Cells(lrow, lcol + lcol_new).Font = cell_font

                    new_sheet.Cells(lrow, lcol + lcol_new).ForeColor = orig_sheet.Cells(lrow, lcol).ForeColor
                    ' The cell Tag is assigned by reference, so the copy points to the same tag
                    ' objects as the original.
                    new_sheet.Cells(lrow, lcol + lcol_new).Tag = orig_sheet.Cells(lrow, lcol).Tag
                    new_sheet.Cells(lrow, lcol + lcol_new).Text = orig_sheet.Cells(lrow, lcol).Text
                    new_sheet.Cells(lrow, lcol + lcol_new).Value = orig_sheet.Cells(lrow, lcol).Value
                    new_sheet.Cells(lrow, lcol + lcol_new).HorizontalAlignment = orig_sheet.Cells(lrow, lcol).HorizontalAlignment
                    new_sheet.Cells(lrow, lcol + lcol_new).VerticalAlignment = orig_sheet.Cells(lrow, lcol).VerticalAlignment

                Next
            Next

            If only_selected_columns Then
                For Each cr In cra
                    ' Only ranges spanning all rows count as column selections here; block ranges
                    ' are ignored in this mode.
                    If cr.Row = -1 And cr.RowCount = -1 Then
                        For lcol = cr.Column To cr.Column + cr.ColumnCount - 1
                            new_sheet.Columns(lcol + lcol_new).Visible = True
                        Next
                    End If
                Next
            ElseIf block_selection Then
                For Each cr In cra

                    ' A whole-row range has Column = -1 and ColumnCount = -1, so this loop runs
                    ' from -1 to -3 and reveals nothing.
                    For lcol = cr.Column To cr.Column + cr.ColumnCount - 1
                        new_sheet.Columns(lcol + lcol_new).Visible = True
                    Next
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Remove columns from drag drop spread if hidden
    ''' Since drag drop report uses a completely new spread with no properties
    ''' </summary>
    ''' <param name="new_sp_spread"></param>
    ''' <remarks></remarks>
    Private Sub RemoveNonVisibleColumns(ByRef new_sp_spread As FpSpread)


        With new_sp_spread.ActiveSheet
            Dim lcol As Integer = 0
            ' The index advances only when a column is kept, because Remove shifts the later
            ' columns left. Example: visibilities True, False, False, True; index 1 is removed
            ' twice, and then the last column, now at index 1, is kept.
            While lcol < .Columns.Count
                If .Columns(lcol).Visible = False Then
                    .Columns.Remove(lcol, 1)
                Else
                    lcol = lcol + 1
                End If
            End While

        End With
    End Sub

    ''' <summary>
    ''' Remove rows from drag drop spread if hidden
    ''' Since drag drop report uses a completely new spread with no properties
    ''' </summary>
    ''' <param name="new_sp_spread"></param>
    ''' <remarks></remarks>
    Private Sub RemoveNonVisibleRows(ByRef new_sp_spread As FpSpread)


        With new_sp_spread.ActiveSheet
            Dim lrow As Integer = 0
            ' The index advances only when a row is kept, since Remove shifts the following rows
            ' up into the current index.
            While lrow < .Rows.Count
                If .Rows(lrow).Visible = False Then
                    .Rows.Remove(lrow, 1)
                Else
                    lrow = lrow + 1
                End If
            End While

        End With
    End Sub


    ''' <summary>
    ''' Dataset Template for drag and drop - Report Items
    ''' </summary>
    ''' <returns>InReport dataset drag table</returns>
    ''' <remarks></remarks>

    Private Function CreatDragDropRowDataSet() As DataSet

        Try

            ' Columns.Add with just a name creates String columns. id_type is filled only for test
            ' event and scalar rows, so the other row kinds leave it DBNull.
            Dim ds As New DataSet("dsDragDrop")
            ds.Tables.Add("DragDrop")

            ' alarm_reg, baseline, blank, HeaderInfo, test_event, test_scalar
            ds.Tables("DragDrop").Columns.Add("id")
            ds.Tables("DragDrop").Columns.Add("id_type")
            ds.Tables("DragDrop").Columns.Add("row_type")


            Return ds

        Catch ex As Exception
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Data Row for drag drop data set report items
    ''' </summary>
    ''' <param name="drag_drop_dataset"></param>
    ''' <param name="datarow_tag"></param>
    ''' <remarks></remarks>
    Private Sub AddRowToDragDropDataSet(ByRef drag_drop_dataset As DataSet, ByVal datarow_tag As RowTag)
        Try
            Dim new_datarow As DataRow

            ' NewRow only creates the row; it joins the table at the Add below, after the Select
            ' Case has filled it.
            new_datarow = drag_drop_dataset.Tables("DragDrop").NewRow

            ' A Nothing tag throws here and the exception is rethrown to the caller. A rowType
            ' matching none of the cases still adds a row with every field DBNull.
            Select Case datarow_tag.rowType

                Case RowType.alarm_reg
                    new_datarow("row_type") = "belmemex_spa_alarm_reg"
                    new_datarow("id") = "belmemex_spa_alarm_reg"
                Case RowType.baseline
                    new_datarow("row_type") = "baseline"
                    new_datarow("id") = "baseline"
                Case RowType.blank
                    new_datarow("row_type") = "blank"
                    new_datarow("id") = "blank"
                Case RowType.HeaderInfo
                    new_datarow("row_type") = "testheader"
                    new_datarow("id") = "testheader"
                ' Event and scalar rows carry the measurement location type id, with id_type
                ' naming the field it comes from; the other kinds store their kind name as id.
                Case RowType.test_event
                    new_datarow("row_type") = "belmemex_test_event_num_data"
                    new_datarow("id_type") = "belmemex_mloc_type_id"
                    new_datarow("id") = datarow_tag.belmemex_mloc_type_id
                Case RowType.test_scalar
                    new_datarow("row_type") = "belmemex_test_scalar_data"
                    new_datarow("id_type") = "belmemex_mloc_type_id"
                    new_datarow("id") = datarow_tag.belmemex_mloc_type_id

                Case RowType.demodblank
                    new_datarow("row_type") = "demodblank"
                    new_datarow("id") = "demodblank"

            End Select

            drag_drop_dataset.Tables("DragDrop").Rows.Add(new_datarow)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' First clears every border on fp_spread's active sheet, then classifies fp_spread's own
    ''' selections using the same -1 markers. When only ranges with Column = -1 and ranges with Row
    ''' = -1 exist, it draws a 1-pixel black border on each cell where they cross. Example: rows 2
    ''' to 3 with column 5 outlines cells (2,5) and (3,5). Any error is swallowed.
    ''' </summary>
    Private Sub OutlineCrossSection(ByRef fp_spread As FpSpread)

        Try
            If _memberSpreadSender Is Nothing Then Return
            Dim cra As CellRange()
            Dim cr As CellRange
            Dim col_select_flag, row_select_flag, block_select_flag As Boolean

            Dim lrow, lcol As Integer


            cra = _memberSpreadSender.ActiveSheet.GetSelections

            'kill all borders
            col_select_flag = False
            row_select_flag = False
            block_select_flag = False
            ' Borders are cleared before any early exit, so a call always removes earlier outlines
            ' even when nothing new is drawn.
            For lrow = 0 To fp_spread.ActiveSheet.Rows.Count - 1
                For lcol = 0 To fp_spread.ActiveSheet.Columns.Count - 1
                    fp_spread.ActiveSheet.Cells(lrow, lcol).Border = Nothing
                Next
            Next

            cra = fp_spread.ActiveSheet.GetSelections
            For Each cr In cra
                If cr.Column = -1 And cr.ColumnCount = -1 Then
                    col_select_flag = True
                    Continue For
                End If
                If cr.Row = -1 And cr.RowCount = -1 Then
                    row_select_flag = True
                    Continue For
                Else
                    block_select_flag = True
                End If
            Next
            ' When all three kinds of range are present, the sheet is left without outlines; a
            ' selection made only of blocks also draws nothing, because the next condition fails.
            If col_select_flag And row_select_flag And block_select_flag Then

                Exit Sub
            End If

            If col_select_flag And row_select_flag Then
                For Each cr In cra
                    If cr.Column = -1 And cr.ColumnCount = -1 Then
                        For Each cr_sub In cra
                            If cr_sub.Row = -1 And cr_sub.RowCount = -1 Then
                                ' The rows come from the range with Column = -1 and the columns
                                ' from the range with Row = -1, so only their intersection gets a
                                ' border.
                                For lrow = cr.Row To cr.Row + cr.RowCount - 1
                                    For lcol = cr_sub.Column To cr_sub.Column + cr_sub.ColumnCount - 1
                                        fp_spread.ActiveSheet.Cells(lrow, lcol).Border = New FarPoint.Win.LineBorder(Color.Black, 1)
                                    Next
                                Next
                            End If
                        Next
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    '''  update the UI controls for the asset's info
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateAssetNamePlate(asset_UUID As String, asset_org_site As String)
        Try
            ' Reloads only when both the UUID and the site match this form's asset, so notices
            ' about other assets are ignored; errors are swallowed.
            If _assetUUIDVal = asset_UUID And _assetOrgSiteVal = asset_org_site Then
                loadStatusListView()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' update the UI controls for the asset's name
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateAssetName(asset_UUID As String, asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, new_name As String)
        Try

            ' Only a matching UUID and site change the title, which is built from the translated
            ' format with the new name filled in.
            If _assetUUIDVal = asset_UUID And _assetOrgSiteVal = asset_org_site Then
                Me.Text = MultiLang.TranslateFormat("Test History - {0}", new_name)
            End If
        Catch ex As Exception

        End Try


    End Sub
#End Region

End Class
End Namespace
