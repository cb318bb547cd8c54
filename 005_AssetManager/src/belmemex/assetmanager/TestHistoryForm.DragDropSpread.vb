' Builds a drag payload from the current selection in the form's member spreadsheet.
' SetDragDropSpread sorts the selections into whole rows, whole columns or cell blocks. It then
' makes a new spread whose first column holds the source row-header labels
' (CopySelectedSpreadsheetLayout) and appends a styled copy of every source column
' (AddColumnsToSheet). The hidden rows and columns are then deleted, which must happen after both
' visibility passes. Each remaining row tag becomes a record in a one-table DataSet, and the
' spread, a reference object, an ID and that DataSet are stored on the active selection's
' drag-drop holder. The file also borders selection crossings, retitles the window on a rename and
' shows a visible/total column count.
Imports ZenroLin
Imports ZenroLin.Simplified


Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model


Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm
    Inherits System.Windows.Forms.Form

    ' *******************************************************************************************************************
    ' * Drag Drop Sub Routines
    ' *******************************************************************************************************************

    'drag drop
    Private Function SetDragDropSpread(Optional ByRef dragID As String = "") As Boolean
        ' Returns True only after all four holder properties are assigned. Any exception on the
        ' way, such as a selected tab whose tag is not a belmemexTechSummaryAttribs, returns False
        ' instead. dragID is ByRef so the caller receives the generated ID.
        Try

            Dim NewSpread As New FpSpread
            Dim RowTag As RowTag = Nothing
            Dim FoundHeader As Boolean = False
            Dim FoundCol As Boolean = False
            Dim FoundBlock As Boolean = False

            Dim HeaderCount As Integer = 0
            Dim ColumnCount As Integer = 0
            Dim BlockHeaderCount As Integer = 0
            Dim BlockColumnCount As Integer = 0

            ' With no member spread there is nothing to copy, so the drag is refused before dragID
            ' is touched.
            If _memberSpreadSender Is Nothing Then Return False

            Dim sels() As CellRange = _memberSpreadSender.activeSheet.GetSelections

            'Step 1 - Add up the total number of columns in the selected blocks
            Dim f As Integer
            'Step 1.5 - Find out if we are going to need to add a column header for the top of the layout
            For f = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                RowTag = CType(_memberSpreadSender.Sheets(0).Rows(f).tag, RowTag)
                Try
                    If (RowTag.rowType = RowType.HeaderInfo) And RowTag IsNot Nothing Then
                        HeaderCount += 1
                        BlockHeaderCount += 1
                    End If
                Catch ex As Exception

                End Try
            Next

            For Each block As CellRange In sels
                ' In a CellRange, Column = -1 with ColumnCount = -1 marks a selection of whole
                ' rows. FoundHeader later becomes the OnlySelectedRows argument of the copy.
                If block.Column = -1 And block.ColumnCount = -1 Then
                    FoundHeader = True

                    For j As Integer = block.Row To block.Row + block.RowCount - 1
                        Dim rowTagJ As RowTag = TryCast(_memberSpreadSender.ActiveSheet.Rows(j).Tag, RowTag)
                        If rowTagJ IsNot Nothing AndAlso rowTagJ.rowType <> 0 Then
                            HeaderCount += 1
                        End If
                    Next j

                ElseIf block.Row = -1 And block.RowCount = -1 Then
                    ' Row = -1 with RowCount = -1 marks whole columns. FoundCol later becomes the
                    ' OnlySelectedColumns argument of AddColumnsToSheet.
                    FoundCol = True
                    ColumnCount += block.ColumnCount
                ElseIf Not _memberSpreadSender.ActiveSheet.GetSelection(0) Is Nothing Then
                    ' Any other range is a cell block. FoundBlock switches both copy steps into
                    ' block mode, where every row and column a block touches is shown.
                    FoundBlock = True
                    BlockColumnCount += block.ColumnCount
                    For j As Integer = block.Row To block.Row + block.RowCount - 1
                        Dim rowTagJ As RowTag = TryCast(_memberSpreadSender.ActiveSheet.Rows(j).Tag, RowTag)
                        If rowTagJ IsNot Nothing AndAlso rowTagJ.rowType <> 0 Then
                            BlockHeaderCount += 1
                        End If
                    Next j
                End If
            Next

            If FoundHeader = False Then
                HeaderCount = 0

                For k As Integer = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                    Dim row As Object = _memberSpreadSender.Sheets(0).Rows(k)
                    If row.Visible Then
                        HeaderCount += 1
                    End If
                Next
            End If
            If FoundCol = False Then
                ColumnCount = 0

                For m As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
                    Dim col As Object = _memberSpreadSender.Sheets(0).Columns(m)
                    If col.Visible Then
                        ColumnCount += 1
                    End If
                Next

            End If

            If FoundHeader = False And FoundCol = False And FoundBlock = True Then
                HeaderCount = BlockHeaderCount
                ColumnCount = BlockColumnCount
            End If

            ' RowHeader is True, so the copy gets a leading label column. For example, selecting
            ' whole rows 3 and 4 yields the visible HeaderInfo rows plus rows 3 and 4, with all
            ' visible columns.
            NewSpread = CopySelectedSpreadsheetLayout(_memberSpreadSender, True, False, FoundHeader, FoundBlock)

            ' Columns are appended after the label column. With neither FoundCol nor FoundBlock
            ' set, source column visibility is kept unchanged.
            AddColumnsToSheet(NewSpread, _memberSpreadSender, FoundCol, FoundBlock)

            ' Hidden rows and columns are physically deleted so the dragged spread holds only the
            ' displayed cross-section. This must run after both visibility passes, because
            ' deleting shifts the indexes that the selection ranges refer to.
            RemoveNonVisibleColumns(NewSpread)
            RemoveNonVisibleRows(NewSpread)

            ' The ID is a fixed prefix plus the current time in the culture's short time format.
            dragID = "TestHistorySpread_" & Now.ToShortTimeString

            ' The selected tab must carry a belmemexTechSummaryAttribs tag. Otherwise this cast
            ' throws and the drag returns False.
            Dim dragSelection = CType(_rightTabControl.SelectedTab.Tag, belmemexTechSummaryAttribs)
            ' Describes where the spread came from. Site and asset come from the form, and test
            ' type, test name and section come from the selected tab's attributes.
            Dim dragRef As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType()
            dragRef.ObjectID = "300000" 'this will not be used currently anyway
            dragRef.SiteID = AssetOrgSite
            dragRef.AssetUUID = AssetUUID
            dragRef.TestTypeID = dragSelection.test_type_id
            dragRef.GMTEvent = ""
            dragRef.SectionID = dragSelection.belmemex_as_sect_id
            dragRef.ComponentID = "AssetManager"
            dragRef.ObjectType = "spread" 'this information is for the footer only, not to be queried against
            dragRef.DisplayEventType = _assetName
            dragRef.TestName = dragSelection.test_name
            dragRef.SectionName = dragSelection.belmemex_as_sect_name

            Dim dsDragDrop As DataSet = CreatDragDropRowDataSet()

            ' Every row left after RemoveNonVisibleRows is visible, and each still carries its
            ' source tag. A row whose tag is missing or not a RowTag throws inside
            ' AddRowToDragDropDataSet and is skipped by the empty Catch.
            For Each dRow As FarPoint.Win.Spread.Row In NewSpread.ActiveSheet.Rows
                Try
                    If dRow.Visible = True Then
                        AddRowToDragDropDataSet(dsDragDrop, CType(dRow.Tag, RowTag))
                    End If

                Catch e As Exception
                End Try
            Next

            ' The payload is published only here, after every earlier step has succeeded.
            _ui.activeselection.reportitems_dragdrop.Spread = NewSpread
            _ui.activeselection.reportitems_dragdrop.dragitemslist = dragRef
            _ui.activeSelection.ReportItems_DragDrop.DragItemID = dragID
            _ui.activeSelection.ReportItems_DragDrop.SpreadInfo = dsDragDrop
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a one-sheet spread with the same row count as the source's active sheet, so row
    ''' indexes match between the two sheets. When RowHeader is True, column 0 carries each row's
    ''' header label. OnlySelectedRows takes priority over BlockSelection. Both modes treat the
    ''' first pass the same way and differ only in which rows the second pass unhides.
    ''' </summary>
    Private Function CopySelectedSpreadsheetLayout(ByRef OrigSpread As FpSpread, ByRef RowHeader As Boolean, ByRef ColHeader As Boolean, ByVal OnlySelectedRows As Boolean, ByVal BlockSelection As Boolean) As FpSpread

        Try
            Dim HSpread As New FpSpread
            Dim OrigSheetView As FarPoint.Win.Spread.SheetView
            Dim CopiedSheetView As FarPoint.Win.Spread.SheetView = New FarPoint.Win.Spread.SheetView

            ' The copy is named with a "c" prefix on the source name.
            HSpread.Name = "c" & OrigSpread.Name
            OrigSheetView = OrigSpread.ActiveSheet
            HSpread.Sheets.Add(CopiedSheetView)

            CopiedSheetView.RowCount = OrigSheetView.RowCount
            ' Column 0 exists only as a home for the row-header labels. Without RowHeader the
            ' sheet starts with no columns, and AddColumnsToSheet's ColSize becomes 0.
            If RowHeader Then CopiedSheetView.ColumnCount = 1 Else CopiedSheetView.ColumnCount = 0

            Dim i As Integer
            Dim j As Integer

            For i = 0 To CopiedSheetView.RowCount - 1
                CopiedSheetView.Rows(i).VerticalAlignment = OrigSheetView.Rows(i).VerticalAlignment
                CopiedSheetView.Rows(i).HorizontalAlignment = OrigSheetView.Rows(i).HorizontalAlignment

                ' In either selection mode only HeaderInfo rows keep their source visibility, and
                ' all other rows start hidden. This way the test header rows travel with whatever
                ' data rows the selection adds back.
                If OnlySelectedRows Then
                    Dim RowTag As RowTag = OrigSheetView.Rows(i).Tag

                    If RowTag IsNot Nothing Then
                        If RowTag.rowType = RowType.HeaderInfo Then
                            CopiedSheetView.Rows(i).Visible = OrigSheetView.Rows(i).Visible
                        Else
                            CopiedSheetView.Rows(i).Visible = False
                        End If
                    Else
                        CopiedSheetView.Rows(i).Visible = False
                    End If
                ElseIf BlockSelection Then

                    Dim RowTag As RowTag = OrigSheetView.Rows(i).Tag

                    If RowTag IsNot Nothing Then
                        If RowTag.rowType = RowType.HeaderInfo Then
                            CopiedSheetView.Rows(i).Visible = OrigSheetView.Rows(i).Visible
                        Else
                            CopiedSheetView.Rows(i).Visible = False
                        End If
                    Else
                        CopiedSheetView.Rows(i).Visible = False
                    End If
                Else
                    CopiedSheetView.Rows(i).Visible = OrigSheetView.Rows(i).Visible
                End If
                CopiedSheetView.Rows(i).Height = OrigSheetView.Rows(i).Height
                ' The tag is copied so SetDragDropSpread can still map each surviving row to a
                ' DataSet record after row removal has shifted indexes.
                CopiedSheetView.Rows(i).Tag = OrigSheetView.Rows(i).Tag

                If RowHeader Then
                    CopiedSheetView.Cells.Item(i, 0).Text = OrigSheetView.RowHeader.Rows(i).Label
                    CopiedSheetView.Cells.Item(i, 0).VerticalAlignment = CellVerticalAlignment.Center
                    CopiedSheetView.Cells.Item(i, 0).HorizontalAlignment = CellHorizontalAlignment.Center

                    ' Column-wide alignment and width are set once, on the first row. The width is
                    ' taken from the source row header so the labels fit as before.
                    If i = 0 Then
                        CopiedSheetView.Columns(0).VerticalAlignment = CellVerticalAlignment.Center
                        CopiedSheetView.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
                        CopiedSheetView.Columns(0).Width = OrigSheetView.RowHeader.Columns(0).Width
                    End If
                End If
            Next

            Dim sels() As CellRange = OrigSpread.ActiveSheet.GetSelections

            ' Whole-row selections unhide exactly their rows. Whole-column ranges have Column = -1
            ' and are skipped here.
            If OnlySelectedRows Then
                For Each block As CellRange In sels
                    If block.Column = -1 And block.ColumnCount = -1 Then
                        For j = block.Row To block.Row + block.RowCount - 1
                            CopiedSheetView.Rows(j).Visible = True
                        Next j
                    End If
                Next
            ElseIf BlockSelection Then
                ' In block mode every selection unhides its rows. A whole-column range has Row =
                ' -1 and RowCount = -1, so j runs from -1 to -3 and the loop does nothing.
                For Each block As CellRange In sels
                    For j = block.Row To block.Row + block.RowCount - 1
                        CopiedSheetView.Rows(j).Visible = True
                    Next j
                Next
            End If

            ' The headers are hidden because the labels now live in column 0 and column identity
            ' comes from the copied cells.
            CopiedSheetView.RowHeader.Visible = False
            CopiedSheetView.ColumnHeader.Visible = False

            Return HSpread
        Catch ex As Exception
            ' The exception is passed on, and SetDragDropSpread's Catch turns it into a False
            ' result.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Appends one copy of each source column after the columns already in NewSpread. Then, for
    ''' each row, it copies cell type, spans, colours, border, font, tag, text, value and alignment.
    ''' This relies on NewSpread having the same row count as the source, which
    ''' CopySelectedSpreadsheetLayout guarantees.
    ''' </summary>
    Private Sub AddColumnsToSheet(ByRef NewSpread As FpSpread, ByVal OrigSpread As FpSpread, ByVal OnlySelectedColumns As Boolean, ByVal BlockSelection As Boolean)
        Try
            Dim sheet As SheetView = NewSpread.ActiveSheet
            Dim hSheet As SheetView = OrigSpread.ActiveSheet
            Dim FC As Font

            Dim x, y As Integer
            ' ColSize is the offset of the first copied column: 1 when a label column exists,
            ' otherwise 0.
            Dim ColSize As Integer = sheet.Columns.Count

            Dim sels() As CellRange = OrigSpread.ActiveSheet.GetSelections

            For x = 0 To hSheet.Columns.Count - 1
                sheet.Columns.Add(x + ColSize, 1)

                ' In either selection mode every copied column starts hidden, and the loop after
                ' this one unhides the selected ones. The label column is not touched and stays
                ' visible.
                If OnlySelectedColumns Then
                    sheet.Columns(x + ColSize).Visible = False
                ElseIf BlockSelection Then
                    sheet.Columns(x + ColSize).Visible = False
                Else
                    sheet.Columns(x + ColSize).Visible = hSheet.Columns(x).Visible
                End If

                sheet.Columns(x + ColSize).VerticalAlignment = hSheet.Columns(x).VerticalAlignment
                sheet.Columns(x + ColSize).HorizontalAlignment = hSheet.Columns(x).HorizontalAlignment
                sheet.Columns(x + ColSize).Width = hSheet.Columns(x).Width

                For y = 0 To sheet.Rows.Count - 1
                    sheet.Cells(y, x + ColSize).CellType = hSheet.Cells(y, x).CellType
                    sheet.Cells(y, x + ColSize).ColumnSpan = hSheet.Cells(y, x).ColumnSpan
                    sheet.Cells(y, x + ColSize).RowSpan = hSheet.Cells(y, x).RowSpan
                    sheet.Cells(y, x + ColSize).BackColor = hSheet.Cells(y, x).BackColor
                    sheet.Cells(y, x + ColSize).Border = hSheet.Cells(y, x).Border

                    ' A cell with no font of its own takes the source sheet's default font, so the
                    ' copy keeps the look it inherited in the original sheet.
                    If hSheet.Cells(y, x).Font Is Nothing Then
                        FC = hSheet.DefaultStyle.Font
                    Else
                        FC = hSheet.Cells(y, x).Font
                    End If
                    sheet.Cells(y, x + ColSize).Font = FC
                    sheet.Cells(y, x + ColSize).ForeColor = hSheet.Cells(y, x).ForeColor

                    sheet.Cells(y, x + ColSize).Tag = hSheet.Cells(y, x).Tag
                    sheet.Cells(y, x + ColSize).Text = hSheet.Cells(y, x).Text
                    sheet.Cells(y, x + ColSize).Value = hSheet.Cells(y, x).Value
                    sheet.Cells(y, x + ColSize).HorizontalAlignment = hSheet.Cells(y, x).HorizontalAlignment
                    sheet.Cells(y, x + ColSize).VerticalAlignment = hSheet.Cells(y, x).VerticalAlignment
                Next y
            Next x

            ' Source column indexes are shifted by ColSize. For example, with a label column
            ' present, selecting source columns 2 to 3 unhides new columns 3 and 4.
            If OnlySelectedColumns Then
                For Each block As CellRange In sels
                    If block.Row = -1 And block.RowCount = -1 Then
                        For y = block.Column To block.Column + block.ColumnCount - 1
                            sheet.Columns(y + ColSize).Visible = True
                        Next y
                    End If
                Next
            ElseIf BlockSelection Then
                ' Whole-row ranges have Column = -1 and ColumnCount = -1. Their loop runs from -1
                ' to -3 and unhides nothing, so only blocks and whole-column ranges add columns.
                For Each block As CellRange In sels
                    For y = block.Column To block.Column + block.ColumnCount - 1
                        sheet.Columns(y + ColSize).Visible = True
                    Next y
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The index only advances when a column is kept, because Remove shifts later columns left.
    ''' Example with visibility [T,F,F,T]: keep at 0, remove at 1 giving [T,F,T], remove at 1 again
    ''' giving [T,T], keep at 1, done.
    ''' </summary>
    Private Sub RemoveNonVisibleColumns(ByRef NewSpread As FpSpread)
        Dim sheet As SheetView = NewSpread.ActiveSheet

        Dim i As Integer = 0
        Do While i < sheet.Columns.Count
            If Not sheet.Columns(i).Visible Then
                sheet.Columns.Remove(i, 1)
            Else
                i += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Uses the same advance-only-when-kept pattern as the column pass, so consecutive hidden rows
    ''' are all removed.
    ''' </summary>
    Private Sub RemoveNonVisibleRows(ByRef NewSpread As FpSpread)
        Dim sheet As SheetView = NewSpread.ActiveSheet

        Dim i As Integer = 0
        Do While i < sheet.Rows.Count
            If Not sheet.Rows(i).Visible Then
                sheet.Rows.Remove(i, 1)
            Else
                i += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Builds one table, "DragDrop", with three string columns. id_type is filled only for test
    ''' event and scalar rows.
    ''' </summary>
    Private Function CreatDragDropRowDataSet() As DataSet
        Try
            Dim ds As New DataSet("dsDragDrop")
            ds.Tables.Add("DragDrop")
            ds.Tables("DragDrop").Columns.Add("id")
            ds.Tables("DragDrop").Columns.Add("id_type")
            ds.Tables("DragDrop").Columns.Add("row_type")

            Return ds
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Maps a row tag to a record. For layout rows such as blank, baseline or header, row_type and
    ''' id both hold the same fixed name. For test event and scalar rows, id is the tag's mloc type
    ''' id and id_type names that field. A row type not listed still adds a record, with every field
    ''' left empty. A Nothing tag throws here and is rethrown to the caller.
    ''' </summary>
    Private Sub AddRowToDragDropDataSet(ByRef dsDragDrop As DataSet, ByVal Tag As RowTag)
        Try
            Dim drNew As DataRow = dsDragDrop.Tables("DragDrop").NewRow
            Select Case Tag.rowType
                Case RowType.alarm_reg
                    drNew.Item("row_type") = "belmemex_spa_alarm_reg"
                    drNew.Item("id") = "belmemex_spa_alarm_reg"
                Case RowType.baseline
                    drNew.Item("row_type") = "baseline"
                    drNew.Item("id") = "baseline"
                Case RowType.blank
                    drNew.Item("row_type") = "blank"
                    drNew.Item("id") = "blank"
                Case RowType.HeaderInfo
                    drNew.Item("row_type") = "testheader"
                    drNew.Item("id") = "testheader"
                Case RowType.test_event
                    drNew.Item("row_type") = "belmemex_test_event_num_data"
                    drNew.Item("id_type") = "belmemex_mloc_type_id"
                    drNew.Item("id") = Tag.belmemex_mloc_type_id
                Case RowType.test_scalar
                    drNew.Item("row_type") = "belmemex_test_scalar_data"
                    drNew.Item("id_type") = "belmemex_mloc_type_id"
                    drNew.Item("id") = Tag.belmemex_mloc_type_id
                Case RowType.demodblank
                    drNew.Item("row_type") = "demodblank"
                    drNew.Item("id") = "demodblank"
            End Select

            dsDragDrop.Tables("DragDrop").Rows.Add(drNew)
        Catch e As Exception
            Throw e
        End Try
    End Sub
    ''' <summary>
    ''' Clears every border in hSpread. It then draws a thin black border only on cells where a
    ''' whole-row range crosses a whole-column range, and only when hSpread has both kinds and no
    ''' cell block. For example, rows 2 to 3 with column 5 selected borders cells (2,5) and (3,5).
    ''' Errors are swallowed.
    ''' </summary>
    Private Sub OutlineCrossSection(ByRef hSpread As FpSpread)

        Try
            If _memberSpreadSender Is Nothing Then Return

            Dim sel As CellRange
            Dim sels() As CellRange = _memberSpreadSender.ActiveSheet.GetSelections()
            Dim hasColRange As Boolean = False
            Dim hasRowRange As Boolean = False
            Dim hasBlockRange As Boolean = False
            Dim i, j As Integer

            For i = 0 To hSpread.ActiveSheet.Rows.Count - 1
                For j = 0 To hSpread.ActiveSheet.Columns.Count - 1
                    hSpread.ActiveSheet.Cells(i, j).Border = Nothing
                Next
            Next

            ' The member spread only gates entry. The ranges classified and drawn are hSpread's
            ' own selections.
            sels = hSpread.ActiveSheet.GetSelections()

            For Each sel In sels
                ' Column = -1 with ColumnCount = -1 marks a whole-row range, and that is what sets
                ' hasColRange here.
                If sel.Column = -1 And sel.ColumnCount = -1 Then
                    hasColRange = True
                ElseIf sel.Row = -1 And sel.RowCount = -1 Then
                    hasRowRange = True
                Else
                    hasBlockRange = True
                End If
            Next

            If hasColRange And hasRowRange And hasBlockRange Then

            ElseIf hasColRange And hasRowRange Then
                For Each sel In sels
                    If sel.Column = -1 And sel.ColumnCount = -1 Then
                        For Each sel2 As CellRange In sels
                            If sel2.Row = -1 And sel2.RowCount = -1 Then
                                For i = sel.Row To sel.Row + sel.RowCount - 1
                                    For j = sel2.Column To sel2.Column + sel2.ColumnCount - 1
                                        hSpread.ActiveSheet.Cells(i, j).Border = New FarPoint.Win.LineBorder(Color.Black, 1)
                                    Next
                                Next
                            End If
                        Next
                    End If
                Next
            ElseIf hasRowRange And hasBlockRange Then

            ElseIf hasColRange And hasBlockRange Then

            ElseIf hasColRange Then

            ElseIf hasRowRange Then

            ElseIf hasBlockRange Then

            End If

        Catch ex As Exception
        End Try


    End Sub

    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String)

        'since the insert/update happens on that screen, then this is automatically updated
    End Sub
    ''' <summary>
    ''' Only this window's title changes, and only when both the UUID and the org site match. The
    ''' remaining parameters do not affect the result.
    ''' </summary>
    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String _
                                , ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String _
                                , ByVal newName As String)

        Try
            'BUG 3606 all with the same UUID need update
            If Me.AssetUUID = asset_UUID And Me.AssetOrgSite = asset_org_site Then
                ' The title format passes through translation with the new name placed in {0}. Any
                ' failure leaves the old title.
                Me.Text = Global.belmemex.util.MultiLang.TranslateFormat("Test History - {0}", newName)
            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Shows visible and total counts for the first sheet's columns as "visible/total". For
    ''' example, 12 columns with 3 hidden display "9/12". Without a member spread the label keeps
    ''' its old text.
    ''' </summary>
    Private Sub setCurrentTestTypeCount(Optional ByVal right_tab_attribs As belmemexTechSummaryAttribs = Nothing, Optional ByVal number_of_test As Integer = 0)

        If _memberSpreadSender Is Nothing Then Return

        ' do a simple count vs. the visibility attributes here.
        'this count does not take into chart columns, as they do not exist at this time
        Dim totalTests As Integer = _memberSpreadSender.Sheets(0).Columns.Count
        Dim visibleTests As Integer = totalTests - getHiddenColumnCount()

        numberOfTestsNumLabel.Text = visibleTests & "/" & totalTests

    End Sub
End Class
End Namespace
