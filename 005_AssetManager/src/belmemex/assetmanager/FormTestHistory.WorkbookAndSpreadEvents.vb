' Builds a hidden, read-only spreadsheet of a component's test history inside a tab page and fills
' it through HistorySpreadGeneration. It also turns the user's clicks on that spreadsheet into the
' shared test selection. Each column's row-0 cell Tag holds a test's GMT date time, which handlers
' copy into _gmtDateTime and _ui.activeSelection before calling setActiveSelection.
' _memberSpreadSender is the spreadsheet that clicks, deletion and data viewing act on. Single
' clicks are ignored until selectFirstItemInSpread or a double click has set it. Deleting a test
' or opening its raw data depends on that selection having been made first.
Imports System.ComponentModel
Imports AssetManager.UserInterface
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports belmemex.util.MultiLang
Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form

    'calculate baseline only once
    'deal with test numbering the initial start of the app (and whenever there is a click the first time) 

#Region "Spreadsheet Representation of Trip"

    ''' <summary>
    ''' Creates a new spreadsheet and sheet and stores them in _FpSpread1 and _FpSpread1_Sheet1,
    ''' replacing any earlier ones. It wires the click and selection handlers and records the
    ''' spreadsheet in right_tab_attribs, which becomes the tab page's Tag. It returns the same tab
    ''' page it was given, with the spreadsheet added but left empty.
    ''' </summary>
    Private Function buildBlankWorkBook(ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByRef top_tab_page As TabPage) As TabPage
        ' create a new fpSpread document
        Dim aText As TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        _FpSpread1 = New FarPoint.Win.Spread.FpSpread
        _FpSpread1_Sheet1 = New FarPoint.Win.Spread.SheetView

        'add to the tab page
        _FpSpread1.Name = "FpSpread1"
        _FpSpread1.Sheets.Add(_FpSpread1_Sheet1)
        _FpSpread1.TabIndex = 0

        ' set the spreadsheet options
        _FpSpread1_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        ' The combined flags let users select whole rows, whole columns or cell blocks, and
        ' FpSpread_CellClick later prunes these kinds against one another.
        _FpSpread1.SelectionBlockOptions = SelectionBlockOptions.Rows Or
                                           SelectionBlockOptions.Cells Or
                                           SelectionBlockOptions.Columns

        ' MultiRange allows several separate ranges at once, which is why FpSpread_CellClick walks
        ' every selection rather than only the first.
        _FpSpread1_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange

        _FpSpread1_Sheet1.Columns.Default.CellType = aText

        'dock the spreadsheet
        _FpSpread1.Dock = DockStyle.Fill

        'add the spreadsheet to this tab
        top_tab_page.Controls.Add(_FpSpread1)
        ' The spreadsheet is added hidden, and nothing in this method makes it visible.
        _FpSpread1.Visible = False

        'add the handlers
        AddHandler _FpSpread1.CellClick, AddressOf Me.FpSpread_CellClick
        AddHandler _FpSpread1.CellDoubleClick, AddressOf Me.FpSpread_CellDoubleClick
        AddHandler _FpSpread1.SelectionChanged, AddressOf Me.FpSpread_SelectionChanged

        'add the spreadsheet to the rightTab object
        right_tab_attribs.rightTabPageLoaded = False
        ' selectFirstItemInSpread later reads the first test's date from this reference, and
        ' rightTabPageLoaded is set to False because no data has been added yet.
        right_tab_attribs.spreadRef = _FpSpread1

        'update the top tab page tag
        top_tab_page.Tag = right_tab_attribs

        buildBlankWorkBook = top_tab_page

    End Function

    ''' <summary>
    ''' Filling the sheet is delegated to a new HistorySpreadGeneration, which also receives the
    ''' baseline flag and the test location combo box. The current test type count is then set to 0.
    ''' </summary>
    Private Sub addDataToWorkBook(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef scalar_dataset _
                                  As Data.DataSet, ByVal asset_org_site As String, ByVal asset_UUID As String, _
                                  ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean)

        ' Only the first call changes the flag; after that it stays False.
        If _firstNumTestsRunOnce Then
            _firstNumTestsRunOnce = False
        End If


        Dim ui As New HistorySpreadGeneration(_references, _assetDS)
        ui.addDataToWorkBook(fp_spread, scalar_dataset, asset_org_site, asset_UUID, right_tab_attribs, update_test_loc, _isBaselineCalculated, ComboBoxTestLocation)
        setCurrentTestTypeCount(right_tab_attribs, 0)

    End Sub

    ''' <summary>
    ''' Returns the filter value "2" when _nonEac is set and "1" otherwise.
    ''' </summary>
    Private Function getEACFilterValue() As String
        If _nonEac Then
            Return "2"
        Else
            Return "1"
        End If
    End Function

#End Region

    ''' <summary>
    ''' Formats with a fixed number of digits after the decimal point, so 3.14159 with 2 gives
    ''' "3.14" (grouping follows the current culture). If FormatNumber throws, the number is
    ''' returned unformatted through an implicit conversion to String.
    ''' </summary>
    Public Shared Function DecimalFormat(original_num As Single, decimal_points As Integer) As String

        Try
            Return FormatNumber(original_num, decimal_points)
        Catch ex As Exception
            Return original_num
        End Try

    End Function

    ''' <summary>
    ''' Appends one "#" per decimal place after a dot, so 3 gives ".###". Zero or a negative count
    ''' returns just ".".
    ''' </summary>
    Public Shared Function BuildDecimalFormatString(decimal_points As Integer) As String
        Dim dot As String = "."

        For i As Integer = 1 To decimal_points
            dot += "#"
        Next
        Return dot
    End Function


    ''' <summary>
    ''' Needs a test column chosen first and asks for confirmation. It re-derives the selection from
    ''' the spreadsheet before calling deleteTest, then resets the caches for the current test type
    ''' and section.
    ''' </summary>
    Private Sub deleteSelectedTest()

        If IsNothing(_memberSpreadSender) Then
            MessageBox.Show(Translate("Please select a Test History Column to Delete"), Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try

            Dim doDelete As DialogResult

            doDelete = MessageBox.Show(Translate("Are you sure you want to delete this test?"), Translate("Delete Test?"), MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            ' The default button is No, so pressing Enter cancels the deletion.
            If doDelete = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            'ensure that selected Test is showing
            If Not showSelectedColumnGraph(_memberSpreadSender) Then
                MessageBox.Show(Translate("Please select a valid test."), Translate("Set Baseline"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' When deleteTest reports failure, the method returns without resetting caches or
            ' reloading the form.
            Dim bDeleted As Boolean = deleteTest()

            If Not bDeleted Then
                Exit Sub
            End If


            'after dtTest is deleted we must reset the ReferencesObject activeSelection object to reflect the new selection
            'otherwise we get errors.  

            'NOW MUST RUN NEW QUERY TO GET UPDATED COLUMNS

            ResetAllCache(_ui.activeSelection.testHistory.test_type_id, _ui.activeSelection.testHistory.belmemex_as_sect_id)

            MessageBox.Show(Translate("The Selected Test has been Deleted"), Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(Translate("The Delete Selection has Failed!"), Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' The form reloads after both success and a caught exception, but not after any of the
        ' earlier Exit Sub paths.
        Me.start(_comboSelection, _ui.activeSelection.testHistory.test_type_id)

    End Sub

    ''' <summary>
    ''' Reads the first selection range of _memberSpreadSender, not the sender argument. The
    ''' selected column's row-0 Tag becomes the active test date. Returns False if there is no
    ''' range, the range has no column, or anything in the block throws.
    ''' </summary>
    Private Function showSelectedColumnGraph(ByVal sender As Object) As Boolean

        'when a column head is clicked on, this function must be called in order to highlight the correct column and set the Ref Objects activeSelection object

        Try

            Dim selRange As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.ActiveSheet.GetSelection(0)

            If selRange Is Nothing Then
                Return False
            End If

            ' A whole-row selection reports Column -1, so no test column can be taken from it.
            If selRange.Column < 0 Then
                Return False
            End If

            _gmtDateTime = _memberSpreadSender.ActiveSheet.Cells(0, selRange.Column).Tag

            'run graph here to highlight the column selected and set in all tabs
            _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, selRange.Column).Tag
            setActiveSelection(_rightTabAttribs)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Makes the first column's test the current one and sets _memberSpreadSender so later single
    ''' clicks are handled. If reading cell (0,0) of the first sheet throws, nothing is changed.
    ''' </summary>
    Private Sub selectFirstItemInSpread(ByVal right_tab_attribs As belmemexTechSummaryAttribs)

        Dim gmt_date_time As String

        Try
            gmt_date_time = CStr(right_tab_attribs.spreadRef.Sheets(0).Cells(0, 0).Tag)
        Catch ex As Exception
            Exit Sub
        End Try

        _gmtDateTime = gmt_date_time

        _ui.activeSelection.testHistory.gmt_date_time = gmt_date_time
        _memberSpreadSender = right_tab_attribs.spreadRef

    End Sub

    ''' <summary>
    ''' The maximum date is joined to the label text before translation. DoEvents lets the panel
    ''' repaint before the caller continues.
    ''' </summary>
    Private Sub setMaxDatePanel(right_tab_attribs As belmemexTechSummaryAttribs)

        If right_tab_attribs.maxDateSet Then
            maxDateLabel.Text = Translate("Max Date - " & right_tab_attribs.maxDateDisplayValue)
            maxDatePanel.Visible = True
        Else
            maxDatePanel.Visible = False
        End If
        Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Clicks in column 0 change nothing. Any other column makes its row-0 Tag the active test
    ''' date. The selections captured before the click are then pruned according to where the click
    ''' landed.
    ''' </summary>
    Private Sub FpSpread_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)

        If IsNothing(_memberSpreadSender) Then
            Exit Sub
        End If

        Dim selRange As FarPoint.Win.Spread.Model.CellRange
        _memberSpreadSender = sender
        _memberSpreadEvent = e
        ' Captures the selections of the clicked spread, so the pruning below works on that
        ' spread's own ranges.
        Dim cellRanges() As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.ActiveSheet.GetSelections

        'select entire column when click column head or column cell, or blank column
        If e.Column <> 0 Then
            _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, e.Column).Tag
            Call setActiveSelection(_rightTabAttribs)
        Else
            Exit Sub
        End If


        ' A click on the corner, both header flags, clears every selection.
        If e.ColumnHeader And e.RowHeader Then
            _memberSpreadSender.ActiveSheet.ClearSelection()
        ElseIf e.ColumnHeader Then 'must deselect rows if there are any selected
            ' On a column-header click, cell blocks that are neither whole rows nor whole columns
            ' are removed, so the header's column selection stands alone.
            For Each selRange In cellRanges
                If selRange.Row = -1 And selRange.RowCount = -1 Then
                    Continue For
                ElseIf selRange.Column = -1 And selRange.ColumnCount = -1 Then
                    Continue For
                Else
                    _memberSpreadSender.ActiveSheet.RemoveSelection(selRange.Row, selRange.Column, selRange.RowCount, selRange.ColumnCount)
                End If
            Next
        ElseIf e.RowHeader Then
            For Each selRange In cellRanges
                If selRange.Row = -1 And selRange.RowCount = -1 Then
                    Continue For
                ElseIf selRange.Column = -1 And selRange.ColumnCount = -1 Then
                    Continue For
                Else
                    _memberSpreadSender.ActiveSheet.RemoveSelection(selRange.Row, selRange.Column, selRange.RowCount, selRange.ColumnCount)
                End If
            Next
        Else
            ' On a plain cell click, whole-row and whole-column ranges are removed and cell blocks
            ' are kept. For example, after clicking the header of column 3 and then a cell in
            ' column 5, the range Row -1, RowCount -1 for column 3 is removed.
            For Each selRange In cellRanges
                If selRange.Row = -1 And selRange.RowCount = -1 Then
                    _memberSpreadSender.ActiveSheet.RemoveSelection(selRange.Row, selRange.Column, selRange.RowCount, selRange.ColumnCount)
                ElseIf selRange.Column = -1 And selRange.ColumnCount = -1 Then
                    _memberSpreadSender.ActiveSheet.RemoveSelection(selRange.Row, selRange.Column, selRange.RowCount, selRange.ColumnCount)
                Else

                End If
            Next

            ' Row -1 puts the active cell on the clicked column without fixing a row.
            _memberSpreadSender.ActiveSheet.SetActiveCell(-1, e.Column)

        End If

    End Sub

#Region "Performance Matters"
    ''' <summary>
    ''' Outlines the cross section for _memberSpreadSender rather than the event's sender. In
    ''' ADMIN_MODE it also refreshes the active menu item.
    ''' </summary>
    Private Sub FpSpread_SelectionChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs)

        OutlineCrossSection(_memberSpreadSender)

        If _references.ActiveSelection.appMode = AppMode.ADMIN_MODE Then

            SetActiveMenuItem()

        End If
    End Sub

    ''' <summary>
    ''' Matches top-level and drop-down items by trimmed, case-insensitive text and stops at the
    ''' first match. Without a sub-menu name, the top item is disabled whatever enable_menu is. With
    ''' a sub-menu name, that item is disabled only when enable_menu is 0 and enabled otherwise.
    ''' </summary>
    Private Sub disableMenuButton(enable_menu As Integer, menu_name As String, Optional sub_menu_name As String = "")

        Dim last_index As Integer = _menuBar.Items.Count - 1
        Dim i As Integer

        For i = 0 To last_index
            Dim a_menu_item As String = _menuBar.Items(i).Text.Trim
            If a_menu_item.ToLower = menu_name.ToLower Then
                If sub_menu_name = "" Then
                    _menuBar.Items(i).Enabled = False
                Else
                    ' CType throws InvalidCastException if the matched top-level item is not a
                    ' ToolStripMenuItem.
                    Dim menu_item As ToolStripMenuItem = CType(_menuBar.Items(i), ToolStripMenuItem)
                    Dim menu_item_name As String = ""
                    Dim i2 As Integer
                    Dim last_index2 As Integer = menu_item.DropDownItems.Count - 1

                    For i2 = 0 To last_index2
                        menu_item_name = menu_item.DropDownItems(i2).Text.Trim
                        If menu_item_name.ToLower = sub_menu_name.ToLower Then
                            If enable_menu = 0 Then
                                menu_item.DropDownItems(i2).Enabled = False
                            Else
                                menu_item.DropDownItems(i2).Enabled = True
                            End If
                            Exit For
                        End If
                    Next
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Records the spreadsheet so single clicks are handled from now on. If a valid column is
    ''' selected, its raw data opens; setActiveSelection runs again here after running inside
    ''' showSelectedColumnGraph.
    ''' </summary>
    Private Sub FpSpread_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)

        _memberSpreadSender = sender
        _memberSpreadEvent = e

        If showSelectedColumnGraph(_memberSpreadSender) Then
            Call setActiveSelection(_rightTabAttribs)
            Call dataButtonClick()
        End If

    End Sub


    ''' <summary>
    ''' When focus returns, the last test picked here is written back into the active selection,
    ''' undoing changes other code made while this form was not focused.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)

        If Not IsNothing(_gmtDateTime) Then
            _ui.activeSelection.testHistory.gmt_date_time = _gmtDateTime
            setActiveSelection(_rightTabAttribs)
        End If

    End Sub

    ''' <summary>
    ''' Late-bound call into the component chosen by _comboSelection, passing this form's hash code.
    ''' Any failure, including a component without methodInterface, shows the same "not available"
    ''' message.
    ''' </summary>
    Private Sub dataButtonClick()

        If _ui.activeSelection.testHistory.gmt_date_time Is Nothing Then
            MessageBox.Show(Translate("Please select a test to view data for."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim belmemexComponent As Object = _references.GetComponentRef(_comboSelection)

        Try
            belmemexComponent.methodInterface(_rightTabAttribs.dataMethodCall, Me.GetHashCode)
        Catch ex As Exception
            MessageBox.Show(Translate("Raw Data not available"), Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

#Region "Handles Form Just In The Case of Query Data With No Historywhen going back to the BelmemexTestHistoryForm"

    ''' <summary>
    ''' Clears only the active selection's date, so _gmtDateTime keeps its value and OnGotFocus can
    ''' still restore it.
    ''' </summary>
    Private Sub resetGmtToNothing()

        'WHEN REFERENCES OBJECT STILL CONTAINS THE LAST SELECTED DATE. THIS HAPPENS
        'WHEN A TEST HAS BEEN SELECTED THEN A PARALLEL COMPONENT HAS BEEN LAUNCHED
        'WHICH POPULATES THE SAME REFERENCES OBJECT BUT CONTAINING A (MAYBE) TEST WITH NO DATA.
        'WHEN WE RETURN TO THIS (BelmemexTechSummary) TAB WE RAN INTO PROBLEMS CAUSING
        'SEVERAL PROGRAM CONTRADICTIONS

        _ui.activeSelection.testHistory.gmt_date_time = Nothing

    End Sub

#End Region

#End Region

End Class
End Namespace
