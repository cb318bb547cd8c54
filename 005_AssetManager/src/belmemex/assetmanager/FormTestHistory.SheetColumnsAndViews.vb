' Copies columns between spread sheets, removes hidden rows and columns, builds a drag-and-drop
' description of rows, and outlines where row and column selections cross. It also refreshes the
' nameplate and title when notified about this form's asset, and keeps the "first-last/total" test
' count label current. Technology-class buttons set button highlights and flags, then call
' startLoading. Several steps depend on shared form state: _memberSpreadSender, _dateList,
' _isBaselineAnchored, _nonEac (set before LoadTechClassTypePanel runs), and
' _showAllTestsLastToggleButtonRef, which the view menu handlers use to swap check marks.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports C1.C1Excel
Imports C1.Win.C1Chart

Imports BelmemexNet.AssetManagerServer
Imports BelmemexNet.UtilMethodServer
Imports BelmemexNet.ReportServer
Imports BelmemexNet.AssetManagerClientSideMsg

Imports System.Drawing.Printing
Imports BelmemexNet.AssetViewer

Imports belmemex.pblh.BLL
Imports belmemex.entities
Imports belmemex.pblh.wcf
Imports belmemex.util
Imports ZenroLin

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends every column of the original active sheet after the columns the new sheet already
    ''' has. Column i of the original becomes column i + cnt. With only_selected_columns or
    ''' block_selection, every appended column starts hidden, and selections on the original then
    ''' reveal some of them. Example: the new sheet has 3 columns and the original has 5, so the
    ''' appended columns are 3 to 7; a selection at column 1 with ColumnCount 2 reveals new columns
    ''' 4 and 5.
    ''' </summary>
    Private Sub AddColumnsToSheet(ByRef new_fp_spread As fpSpread, ByVal orig_fp_spread As fpSpread, ByVal only_selected_columns As Boolean, ByVal block_selection As Boolean)
        Try
            Dim i As Integer
            Dim row_cnt As Integer

            Dim new_view As SheetView = new_fp_spread.ActiveSheet
            Dim orig_view As SheetView = orig_fp_spread.ActiveSheet

            Dim cell_range As CellRange
            Dim cnt As Integer

            Dim dfont As System.Drawing.Font

            ' Taken before any column is added, so this is the fixed offset of the first appended
            ' column.
            cnt = new_view.Columns.Count
            ' Selections are read from the original sheet, and their column indexes are later
            ' shifted by cnt onto the new sheet.
            Dim sels() As CellRange = orig_fp_spread.ActiveSheet.GetSelections

            'add new columns to the sheet
            For i = 0 To orig_view.Columns.Count - 1
                new_view.Columns.Add(i + cnt, 1)

                If only_selected_columns Then
                    new_view.Columns(i + cnt).Visible = False
                    'make all column invisible

                ElseIf block_selection Then
                    new_view.Columns(i + cnt).Visible = False

                Else
                    new_view.Columns(i + cnt).Visible = orig_view.Columns(i).Visible
                End If

                new_view.Columns(i + cnt).VerticalAlignment = orig_view.Columns(i).VerticalAlignment
                new_view.Columns(i + cnt).HorizontalAlignment = orig_view.Columns(i).HorizontalAlignment
                new_view.Columns(i + cnt).Width = orig_view.Columns(i).Width

                ' The row count comes from the new sheet, so only that many rows of each original
                ' column are copied.
                For row_cnt = 0 To new_view.Rows.Count - 1

                    'copy a single cell
                    new_view.Cells(row_cnt, i + cnt).CellType = orig_view.Cells(row_cnt, i).CellType
                    new_view.Cells(row_cnt, i + cnt).ColumnSpan = orig_view.Cells(row_cnt, i).ColumnSpan
                    new_view.Cells(row_cnt, i + cnt).RowSpan = orig_view.Cells(row_cnt, i).RowSpan
                    new_view.Cells(row_cnt, i + cnt).BackColor = orig_view.Cells(row_cnt, i).BackColor
                    new_view.Cells(row_cnt, i + cnt).Border = orig_view.Cells(row_cnt, i).Border
                    ' A cell with no font of its own falls back to the original sheet's default
                    ' style font, so the copy keeps the original look even if the new sheet's
                    ' defaults differ.
                    If orig_view.Cells(row_cnt, i).Font Is Nothing Then
                        dfont = orig_view.DefaultStyle.Font
                    Else
                        dfont = orig_view.Cells(row_cnt, i).Font
                    End If
                    new_view.Cells(row_cnt, i + cnt).Font = dfont

                    new_view.Cells(row_cnt, i + cnt).ForeColor = orig_view.Cells(row_cnt, i).ForeColor
                    new_view.Cells(row_cnt, i + cnt).Tag = orig_view.Cells(row_cnt, i).Tag
                    new_view.Cells(row_cnt, i + cnt).Text = orig_view.Cells(row_cnt, i).Text
                    new_view.Cells(row_cnt, i + cnt).Value = orig_view.Cells(row_cnt, i).Value

                    new_view.Cells(row_cnt, i + cnt).HorizontalAlignment = orig_view.Cells(row_cnt, i).HorizontalAlignment
                    new_view.Cells(row_cnt, i + cnt).VerticalAlignment = orig_view.Cells(row_cnt, i).VerticalAlignment
                Next
            Next

            If only_selected_columns = True Then

                For Each cell_range In sels

                    ' Only whole-column selections count here, marked by Row and RowCount both
                    ' being -1. Block or row selections leave their columns hidden.
                    If (cell_range.Row = -1 And cell_range.RowCount = -1) Then
                        For i = cell_range.Column To cell_range.Column + cell_range.ColumnCount - 1
                            new_view.Columns(i + cnt).Visible = True
                        Next
                    End If
                Next
            ElseIf block_selection = True Then
                ' Every selection reveals the columns it spans, whatever rows it covers. A
                ' whole-row selection has Column and ColumnCount of -1, so the range runs from -1
                ' to -3, never executes, and reveals nothing.
                For Each cell_range In sels
                    For i = cell_range.Column To cell_range.Column + cell_range.ColumnCount - 1
                        new_view.Columns(i + cnt).Visible = True
                    Next
                Next
            End If


        Catch ex As Exception
            ' Passes the failure to the caller, which decides how to handle a partly built sheet.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Deletes every hidden column from the active sheet, in place.
    ''' </summary>
    Private Sub RemoveNonVisibleColumns(ByRef new_fp_spread As fpSpread)
        Dim sheet_view As SheetView
        Dim cnt As Integer
        sheet_view = new_fp_spread.ActiveSheet

        cnt = 0
        ' The count is re-read on each pass because removal shrinks it.
        Do While cnt < sheet_view.Columns.Count
            If sheet_view.Columns(cnt).Visible = False Then
                ' The index does not advance after a removal, because the next column shifts into
                ' the same index. Example: visible, hidden, hidden, visible removes index 1 twice
                ' and then keeps the last column at index 1.
                sheet_view.Columns.Remove(cnt, 1)
            Else
                cnt = cnt + 1
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Same in-place pruning as for columns, applied to hidden rows.
    ''' </summary>
    Private Sub RemoveNonVisibleRows(ByRef new_fp_spread As fpSpread)
        Dim sheet_view As SheetView
        Dim cnt As Integer
        sheet_view = new_fp_spread.ActiveSheet

        cnt = 0
        Do While cnt < sheet_view.Rows.Count
            If Not sheet_view.Rows(cnt).Visible Then
                ' The index stays put so the row that shifts down into this position is also
                ' checked.
                sheet_view.Rows.Remove(cnt, 1)
            Else
                cnt += 1
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Returns a new, empty DataSet holding one table, "DragDrop", with three string-typed columns:
    ''' id, id_type and row_type. AddRowToDragDropDataSet fills it one row at a time.
    ''' </summary>
    Private Function CreatDragDropRowDataSet() As DataSet
        Try

            Dim drag_drop_dataset As New DataSet("dsDragDrop")
            drag_drop_dataset.Tables.Add("DragDrop")
            drag_drop_dataset.Tables("DragDrop").Columns.Add("id")
            drag_drop_dataset.Tables("DragDrop").Columns.Add("id_type")
            drag_drop_dataset.Tables("DragDrop").Columns.Add("row_type")

            Return drag_drop_dataset
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Adds one row describing a spreadsheet row for drag and drop. Only test event and test scalar
    ''' rows carry a real id, with id_type set to belmemex_mloc_type_id. Every other kind uses its
    ''' row type text as the id and leaves id_type empty.
    ''' </summary>
    Private Sub AddRowToDragDropDataSet(ByRef drag_drop_dataset As DataSet, ByVal row_tag As RowTag)
        Try
            ' The row is created from the table's schema but joins the table only at the end. A
            ' row type not listed below is still added, with all three fields left null.
            Dim drag_drop_row As DataRow = drag_drop_dataset.Tables("DragDrop").NewRow
            Select Case row_tag.rowType

                Case RowType.alarm_reg

                    drag_drop_row("row_type") = "belmemex_spa_alarm_reg"

                    drag_drop_row("id") = "belmemex_spa_alarm_reg"


                Case RowType.baseline

                    drag_drop_row("row_type") = "baseline"

                    drag_drop_row("id") = "baseline"

                Case RowType.blank

                    drag_drop_row("row_type") = "blank"

                    drag_drop_row("id") = "blank"

                Case RowType.HeaderInfo

                    drag_drop_row("row_type") = "testheader"

                    drag_drop_row("id") = "testheader"

                Case RowType.test_event

                    drag_drop_row("row_type") = "belmemex_test_event_num_data"
                    drag_drop_row("id_type") = "belmemex_mloc_type_id"
                    drag_drop_row("id") = row_tag.belmemex_mloc_type_id

                Case RowType.test_scalar

                    drag_drop_row("row_type") = "belmemex_test_scalar_data"
                    drag_drop_row("id_type") = "belmemex_mloc_type_id"
                    drag_drop_row("id") = row_tag.belmemex_mloc_type_id

                Case RowType.demodblank
                    drag_drop_row("row_type") = "demodblank"
                    drag_drop_row("id") = "demodblank"
            End Select

            drag_drop_dataset.Tables("DragDrop").Rows.Add(drag_drop_row)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Draws a thin black border on cells where whole-row and whole-column selections of h_spread
    ''' intersect, after clearing every border. It does nothing when _memberSpreadSender is Nothing.
    ''' Any exception is swallowed, so a failure leaves the borders partly cleared.
    ''' </summary>
    Private Sub OutlineCrossSection(ByRef h_spread As fpSpread)

        Try

            If _memberSpreadSender Is Nothing Then Exit Sub

            Dim cell_range As CellRange
            Dim sels() As CellRange
            Dim i As Integer
            Dim col As Integer

            Dim cell_cross_range As CellRange
            Dim sel_cross_cross_range As CellRange

            sels = _memberSpreadSender.ActiveSheet().GetSelections()

            Dim reselectColumns As Boolean
            Dim reselectRows As Boolean
            Dim reselectCrosshair As Boolean

            reselectColumns = False
            reselectRows = False
            reselectCrosshair = False

            'remove all borders to start
            For i = 0 To h_spread.ActiveSheet.Rows.Count - 1
                For col = 0 To h_spread.ActiveSheet.Columns.Count - 1
                    h_spread.ActiveSheet.Cells(i, col).Border = Nothing
                Next
            Next

            sels = h_spread.ActiveSheet.GetSelections()

            ' A range with Column and ColumnCount of -1 spans all columns and sets
            ' reselectColumns. A range with Row and RowCount of -1 spans all rows and sets
            ' reselectRows. Any other range sets reselectCrosshair.
            For Each cell_range In sels
                If (cell_range.Column = -1 And cell_range.ColumnCount = -1) Then
                    reselectColumns = True
                ElseIf (cell_range.Row = -1 And cell_range.RowCount = -1) Then
                    reselectRows = True
                Else
                    reselectCrosshair = True
                End If
            Next

            '(AND OUTLINE ALL CROSSHAIR SELECTIONS)
            If (reselectColumns = True And reselectRows = True And reselectCrosshair = True) Then

            ElseIf (reselectColumns = True And reselectRows = True) Then
                ' Borders are drawn only when both whole-row and whole-column ranges exist and no
                ' other kind does. Each range of the first kind is paired with each range of the
                ' second.
                For Each cell_cross_range In sels
                    If (cell_cross_range.Column = -1 And cell_cross_range.ColumnCount = -1) Then
                        'this is a column selection
                        For Each sel_cross_cross_range In sels

                            If (sel_cross_cross_range.Row = -1 And sel_cross_cross_range.RowCount = -1) Then
                                'this is a row selection
                                For i = cell_cross_range.Row To cell_cross_range.Row + cell_cross_range.RowCount - 1
                                    For col = sel_cross_cross_range.Column To sel_cross_cross_range.Column + sel_cross_cross_range.ColumnCount - 1
                                        ' Example: a range at Row 2 with RowCount 2 spanning all
                                        ' columns, paired with a range at Column 5 with
                                        ' ColumnCount 1 spanning all rows, outlines cells (2,5)
                                        ' and (3,5).
                                        h_spread.ActiveSheet.Cells(i, col).Border = New FarPoint.Win.LineBorder(Color.Black, 1)
                                    Next
                                Next
                            End If
                        Next
                    End If
                Next
            ElseIf (reselectColumns = True And reselectCrosshair = True) Then

            ElseIf (reselectRows = True And reselectCrosshair = True) Then

            ElseIf (reselectColumns = True) Then

            ElseIf (reselectRows = True) Then

            ElseIf (reselectCrosshair = True) Then

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' potentially updates the asset NamePlate information.
    ''' </summary>
    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String)
        ' Reloads the nameplate only when both the UUID and the org site match this form's asset.
        ' Notices for other assets are ignored, and errors are swallowed.
        Try
            If _assetUUIDVal = asset_UUID And _assetOrgSiteVal = asset_org_site Then
                loadNamePlatePanel()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String,
                                   ByVal as_db_site As String, ByVal as_db_id As String,
                                   ByVal as_type_code As String, ByVal new_name As String)
        Try
            If _assetUUIDVal = asset_UUID And _assetOrgSiteVal = asset_org_site Then
                ' Only the window title changes. The title text is the one SaveToExcel later
                ' passes to the export.
                Text = MultiLang.TranslateFormat("Test History - {0}", new_name)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets the number of current displayed Test type.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setCurrentTestTypeCount(Optional ByVal right_tab_attribs As belmemexTechSummaryAttribs = Nothing, Optional ByVal number_of_test As Integer = 0)

        ' Uses the passed attributes, or _rightTabAttribs when none are given. The starting total
        ' is that object's numberOfTests.
        Dim rtaAttrib As belmemexTechSummaryAttribs
        Dim totalTestCount As Integer
        Dim testCount As Integer

        If right_tab_attribs Is Nothing Then
            rtaAttrib = _rightTabAttribs
        Else
            rtaAttrib = right_tab_attribs
        End If

        testCount = number_of_test

        totalTestCount = rtaAttrib.numberOfTests

        ' The label reads "first-last/total". With 30 dates and 10 tests it shows "21-30/30", and
        ' "22-30/30" when the baseline is anchored. When there is no date list, it shows
        ' "1-n/n".
        If _dateList Is Nothing Then
            numberOfTestsNumLabel.Text = "1" + "-" + CType(totalTestCount, String) + "/" + CType(totalTestCount, String)
        ElseIf _dateList.Count = 0 Then
            numberOfTestsNumLabel.Text = "0"
        Else
            If (_dateList.Count - totalTestCount) = 0 Then
                numberOfTestsNumLabel.Text = ("1" + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString())
            ElseIf _isBaselineAnchored Then
                numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 2).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
            Else
                numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 1).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
            End If

        End If

        ' Recomputes the total from the spread only when the sender's parent Tag holds attributes
        ' with the same section, tech class and test type. If the sender exists but does not
        ' match, the label keeps the first computation, and the 500 substitution is not applied.
        If _memberSpreadSender IsNot Nothing Then
            If _memberSpreadSender.parent IsNot Nothing Then
                If _memberSpreadSender.parent.tag IsNot Nothing Then
                    Dim sheet1 As belmemexTechSummaryAttribs = CType(_memberSpreadSender.parent.tag, belmemexTechSummaryAttribs)
                    If sheet1.belmemex_as_sect_id = rtaAttrib.belmemex_as_sect_id And sheet1.belmemex_tech_class_id = rtaAttrib.belmemex_tech_class_id And sheet1.test_type_id = rtaAttrib.test_type_id Then

                        ' Counts the columns of the first sheet, not the active sheet, and
                        ' subtracts the hidden ones. Example: 12 columns with 2 hidden gives a
                        ' total of 10.
                        totalTestCount = _memberSpreadSender.Sheets(0).Columns.Count
                        totalTestCount = totalTestCount - getHiddenColumnCount()

                        If totalTestCount = 500 Then 'this covers the indefinite case, We don't know the real count since the query is limiting the indefinate numbers.
                            totalTestCount = testCount - getHiddenColumnCount() 'Replacing the 500 number with active 500 limit.
                        End If

                        If _dateList Is Nothing Then
                            numberOfTestsNumLabel.Text = "1" + "-" + CType(totalTestCount, String) + "/" + CType(totalTestCount, String)
                        ElseIf _dateList.Count = 0 Then
                            numberOfTestsNumLabel.Text = "0"
                        Else
                            If (_dateList.Count - totalTestCount) = 0 Then
                                numberOfTestsNumLabel.Text = ("1" + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString())
                            ElseIf _isBaselineAnchored Then
                                numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 2).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
                            Else
                                numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 1).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
                            End If

                        End If

                    End If
                End If
            End If
        Else

            '*****************************************************************
            'BEGIN - This section handles the case when a new tab is created.
            '*****************************************************************
            If totalTestCount = 500 Then 'this covers the indefinite case, We don't know the real count since the query is limiting the indefinate numbers.
                totalTestCount = testCount - getHiddenColumnCount() 'Replacing the 500 number with active 500 limit.
            End If

            If _dateList Is Nothing Then
                numberOfTestsNumLabel.Text = "1" + "-" + CType(totalTestCount, String) + "/" + CType(totalTestCount, String)
            ElseIf _dateList.Count = 0 Then
                numberOfTestsNumLabel.Text = "0"
            Else
                If (_dateList.Count - totalTestCount) = 0 Then
                    numberOfTestsNumLabel.Text = ("1" + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString())
                ElseIf _isBaselineAnchored Then
                    numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 2).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
                Else
                    numberOfTestsNumLabel.Text = ((_dateList.Count - totalTestCount) + 1).ToString() + "-" + _dateList.Count.ToString() + "/" + _dateList.Count.ToString()
                End If

            End If
            '*****************************************************************
            'END - This section handles the case when a new tab is created.
            '*****************************************************************
        End If

        ' A total of 0 with no date list yields "1-0/0", which is shown as "0" instead.
        If numberOfTestsNumLabel.Text = "1-0/0" Then
            numberOfTestsNumLabel.Text = "0"
        End If

    End Sub

    ''' <summary>
    ''' Tag of the button must hold a BelmemexTechClass value. Setting _nonEac before loading makes
    ''' the PdM class highlight this button instead of btnBELMEMEX.
    ''' </summary>
    Private Sub btnEMAX_Click(sender As Object, e As EventArgs) Handles btnEMAX.Click
        _nonEac = True
        'set enabled status of scm config menu option
        _scmConfigmenuItem.Enabled = False
        LoadTechClassTypePanel(sender.tag)
    End Sub

    ''' <summary>
    ''' Also sets _nonEac, but LoadTechClassTypePanel reads that flag only for the PdM class.
    ''' Sender.tag is late bound, so a Tag that is not a BelmemexTechClass fails only at run time.
    ''' </summary>
    Private Sub btnMCE_Click(sender As Object, e As EventArgs) Handles btnMCE.Click
        _nonEac = True
        'set enabled status of scm config menu option
        _scmConfigmenuItem.Enabled = False
        LoadTechClassTypePanel(sender.tag)
    End Sub
    ''' <summary>
    ''' Marks a button as active with a thicker border and a lighter fill. The FlatAppearance
    ''' settings take visible effect only on flat-style buttons.
    ''' </summary>
    Private Sub btnSetSelected(button As Button)
        button.FlatAppearance.BorderSize = 2
        button.FlatAppearance.BorderColor = Color.LightSlateGray

        button.BackColor = Color.SkyBlue
    End Sub
    ''' <summary>
    ''' Restores the inactive look, so exactly one of the three class buttons looks selected after
    ''' each load.
    ''' </summary>
    Private Sub btnSetUnselected(button As Button)
        button.FlatAppearance.BorderSize = 1
        button.FlatAppearance.BorderColor = Color.Gray

        button.BackColor = Color.LightSteelBlue
    End Sub
    ''' <summary>
    ''' For PdM, highlights btnEMAX when _nonEac is set and btnBELMEMEX when it is not, and enables
    ''' the data graph menu. For any other class, highlights btnMCE and disables the data graph
    ''' menu.
    ''' </summary>
    Private Sub LoadTechClassTypePanel(belmemex_tech_class_id As BelmemexTechClass)


        'load test types based on technology class
        If CType(belmemex_tech_class_id, Integer) = CType(BelmemexTechClass.PdM, Integer) Then
            If _nonEac Then
                btnSetSelected(btnEMAX)
                btnSetUnselected(btnMCE)
                btnSetUnselected(btnBELMEMEX)
                _dataGraphMenuItem.Enabled = True

            Else
                btnSetSelected(btnBELMEMEX)
                btnSetUnselected(btnMCE)
                btnSetUnselected(btnEMAX)
                _dataGraphMenuItem.Enabled = True

            End If
        Else
            btnSetSelected(btnMCE)
            btnSetUnselected(btnEMAX)
            btnSetUnselected(btnBELMEMEX)
            _dataGraphMenuItem.Enabled = False

        End If
        ' Both flags are set again on every class switch, before loading starts.
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True


        ' The class is stored as the text of its integer value and is in place before startLoading
        ' is called.
        _comboSelection = CType(belmemex_tech_class_id, Integer).ToString
        startLoading()

    End Sub
    Private Sub SaveToExcel()

        Dim right_tab_control As TabPage
        Dim right_tab_attribs As belmemexTechSummaryAttribs

        Dim export As HistoryExportToExcel
        export = New HistoryExportToExcel(_references)

        ' A tab page must be selected, and its Tag must hold belmemexTechSummaryAttribs. The export
        ' covers that tab's test type.
        right_tab_control = _rightTabControl.TabPages.Item(_rightTabControl.SelectedIndex)
        right_tab_attribs = CType(right_tab_control.Tag, belmemexTechSummaryAttribs)

        Dim sel_ident As SelectionIdentifier

        ' The identifier is built from the form's current org site and UUID, so the export refers
        ' to the asset this form shows.
        sel_ident = New SelectionIdentifier(_assetOrgSiteVal, _assetUUIDVal)
        ' The form's title, set by UpdateAssetName, is handed to the export together with the
        ' selected tab's attributes.
        export.Export(sel_ident, Text, right_tab_attribs)

    End Sub

    ''' <summary>
    ''' showAllTests(False, False) runs both before and after the check marks are updated. Clicking
    ''' the item that is already current changes no check mark. _showAllTestsLastToggleButtonRef
    ''' must already be set, because it is dereferenced whenever it differs from the clicked item.
    ''' </summary>
    Private Sub ViewFromLastBaseline(ByVal sender As ToolStripMenuItem)
        Dim menuItem As ToolStripMenuItem
        menuItem = sender

        _firstNumTestsRunOnce = True
        showAllTests(False, False)

        If _showAllTestsLastToggleButtonRef IsNot menuItem Then
            ' Swaps the check marks. Example: the previous item is checked and this one is not, so
            ' the previous item becomes unchecked and this one checked.
            _showAllTestsLastToggleButtonRef.Checked = menuItem.Checked
            menuItem.Checked = Not menuItem.Checked
        End If
        showAllTests(False, False)

        ' Recorded last, so the next toggle compares against this item.
        _showAllTestsLastToggleButtonRef = sender

    End Sub

    ''' <summary>
    ''' Same check-mark swap as ViewFromLastBaseline, but showAllTests runs once, with True as its
    ''' first argument, after the swap.
    ''' </summary>
    Private Sub ViewAllTests(ByVal sender As ToolStripMenuItem)

        Dim menuItem As ToolStripMenuItem
        menuItem = sender

        _firstNumTestsRunOnce = True


        If _showAllTestsLastToggleButtonRef IsNot menuItem Then
            _showAllTestsLastToggleButtonRef.Checked = menuItem.Checked
            menuItem.Checked = Not menuItem.Checked
        End If
        showAllTests(True, False)

        _showAllTestsLastToggleButtonRef = sender
    End Sub

    Private Sub ViewModelWarnings()

        ' The pdo and UI references are passed to the interface before the dialog is opened. The
        ' empty strings are handed through unchanged.
        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showModelWarningSettings(True, "", "", "", "", "", "", "")

    End Sub


    Private Sub ViewGlobalWarnings()

        ' Uses the same reference setup as ViewModelWarnings, then opens the global warning
        ' settings with six empty strings.
        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showGlobalWarningSettings(True, "", "", "", "", "", "")

    End Sub


End Class
End Namespace
