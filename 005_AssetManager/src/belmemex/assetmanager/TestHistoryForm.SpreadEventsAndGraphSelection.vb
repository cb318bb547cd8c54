' Handles clicks, double-clicks and selection changes on the test-history spread grid, and turns
' the current selection into menu state, a graph, or a request to view test data. The click
' handlers store the clicked spread in _memberSpreadSender, and every helper below reads that
' stored spread. Each column's test date comes from the Tag of its row-0 cell. Each row's Tag
' holds an object whose belmemex_mloc_id names a measurement location. A single click sets
' _ui.activeSelection.testHistory.gmt_date_time, and dataButtonClick refuses to run until that
' value is set.
Imports belmemex.source
Imports ZenroLin.Simplified
Imports belmemex.source.util
Imports belmemex.util
Imports belmemex.blls
Imports belmemexConst.AttribValueTypeConst.ValueTypes

Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable
    ''' <summary>
    ''' Set by both click handlers, together with _memberSpreadSender, to the event args of the
    ''' latest click or double-click.
    ''' </summary>
    Private _memberSpreadEvent As Object

    ''' <summary>
    ''' Late-bound receiver of RequestToViewTestData, so the call in dataButtonClick is resolved at
    ''' run time.
    ''' </summary>
    Private ownerContainer As Object

    ''' <summary>
    ''' A click in column 0 stores the spread and the args, then stops. Any other column updates the
    ''' selected test date, then prunes the selection according to where the click landed.
    ''' </summary>
    Private Sub FpSpread_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        If _memberSpreadSender Is Nothing Then
            Return
        End If
        ' Selections are read from the clicked spread, after it replaces the stored one. Until
        ' some handler has stored a spread, this handler returns and never stores
        ' one itself.
        _memberSpreadSender = sender
        _memberSpreadEvent = e
        ' The ranges are read once, before any RemoveSelection call, so the loops below walk that
        ' snapshot rather than the changing selection.
        Dim ranges As FarPoint.Win.Spread.Model.CellRange() = _memberSpreadSender.ActiveSheet.GetSelections()
        Dim range As FarPoint.Win.Spread.Model.CellRange

        If e.Column = 0 Then
            Exit Sub
        End If
        ' The row-0 cell Tag of the clicked column holds that column's test date, and it becomes
        ' the active selection's date.
        _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, e.Column).Tag

        setActiveSelection(_rightTabAttribs)

        ' A click on the corner cell, where both headers meet, drops every selection.
        If e.ColumnHeader And e.RowHeader Then
            _memberSpreadSender.ActiveSheet.ClearSelection()
        ElseIf e.ColumnHeader Then
            ' On a header click, whole-column and whole-row ranges are kept. Only ordinary cell
            ' ranges are removed.
            For Each range In ranges
                If (range.Row = -1) And (range.RowCount = -1) Then
                ElseIf (range.Column = -1) And (range.ColumnCount = -1) Then
                    'entire row has been selected
                Else
                    'entire cell range selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
                End If
            Next
        ElseIf e.RowHeader Then
            For Each range In ranges
                If (range.Row = -1) And (range.RowCount = -1) Then
                ElseIf (range.Column = -1) And (range.ColumnCount = -1) Then
                    'entire row has been selected
                Else
                    'entire cell range selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
                End If
            Next
        Else
            ' On a plain cell click the rule is reversed: whole columns and whole rows are
            ' removed, and ordinary cell ranges stay.
            For Each range In ranges
                If (range.Row = -1) And (range.RowCount = -1) Then
                    'entire column has been selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
                ElseIf (range.Column = -1) And (range.ColumnCount = -1) Then
                    'entire row has been selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
                Else
                    'entire cell range has been selected
                End If
            Next
            ' Row -1 makes the clicked column active without making any cell active.
            _memberSpreadSender.ActiveSheet.SetActiveCell(-1, e.Column)
        End If


    End Sub


    ''' <summary>
    ''' Outlines the stored spread, not the sender argument. Menu items are refreshed only in
    ''' History mode.
    ''' </summary>
    Private Sub FpSpread_SelectionChanged(sender As Object, e As FarPoint.Win.Spread.SelectionChangedEventArgs)
        OutlineCrossSection(_memberSpreadSender)
        If _ui.activeSelection.appMode = AppMode.History Then
            SetActiveMenuItem()
        End If

    End Sub

    ''' <summary>
    ''' Finds the first top-level item whose trimmed text matches menu_name, ignoring case. It then
    ''' acts on that item or on its first sub-item with a matching name.
    ''' </summary>
    Private Sub disableMenuButton(enable As Integer, menu_name As String, Optional sub_menu_name As String = "")

        For i As Integer = 0 To _menuBar.Items.Count - 1
            Dim mi As String = _menuBar.Items(i).Text.Trim
            If mi.ToLower = menu_name.ToLower Then
                ' With no sub-menu name, the top-level item is disabled whatever enable holds.
                ' Only sub-items honour enable, where 0 disables and any other value enables.
                If sub_menu_name = "" Then
                    _menuBar.Items(i).Enabled = False
                Else
                    Dim msub As String = ""
                    Dim mainMenu As ToolStripMenuItem = _menuBar.Items(i)
                    For j As Integer = 0 To mainMenu.DropDownItems.Count - 1
                        msub = mainMenu.DropDownItems.Item(j).Text.Trim
                        If msub.ToLower = sub_menu_name.ToLower Then
                            If enable = 0 Then
                                mainMenu.DropDownItems.Item(j).Enabled = False
                            Else
                                mainMenu.DropDownItems.Item(j).Enabled = True
                            End If
                            Exit For
                        End If
                    Next
                End If
                ' Stops after the first matching top-level item, so later items with the same name
                ' are never touched.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores the spread and the args without the null check used in CellClick. This gives the
    ''' single-click handler a spread to work with. Data is requested only if a column graph was
    ''' shown.
    ''' </summary>
    Private Sub FpSpread_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        _memberSpreadSender = sender
        _memberSpreadEvent = e
        If Me.showSelectedColumnGraph(_memberSpreadSender) Then
            Me.setActiveSelection(_rightTabAttribs)
            Me.dataButtonClick()
        End If
    End Sub

    ''' <summary>
    ''' update the active selection
    ''' </summary>
    ''' <param name="e"></param>

    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' Restores the test date kept in _gmtDateTime when the form regains focus, so the active
        ' selection again points at this form's test.
        If Not _gmtDateTime Is Nothing Then
            _ui.activeSelection.testHistory.gmt_date_time = _gmtDateTime
            setActiveSelection(_rightTabAttribs)
        End If
    End Sub


    Private Sub dataButtonClick()


        ' Without a selected test date nothing is requested, and the user is asked to pick a test.
        If _ui.activeSelection.testHistory.gmt_date_time Is Nothing Then
            InformUser.Info(MultiLang.Translate("Please select a test to view data for."), MultiLang.Translate("Test History"))
            Exit Sub
        End If
        Try
            Dim args As ZenroLin.TestDataIdentifierArgs
            args = New ZenroLin.TestDataIdentifierArgs
            args.Selection = selection
            args.SectionType = _rightTabAttribs.belmemex_as_sect_id
            args.TestType = _rightTabAttribs.test_type_id
            args.TechClass = _rightTabAttribs.belmemex_tech_class_id
            ' The date sent comes from the column of the first selection range, which need not be
            ' the clicked cell.
            Dim range As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.ActiveSheet.GetSelection(0)
            args.TestDate = CType(_memberSpreadSender.ActiveSheet.Cells(0, range.Column).Tag, Date)

            ownerContainer.RequestToViewTestData(args)
        Catch ex As Exception
            ' Any failure ends here, including a missing tag, a tag that is not a Date, or a
            ' failing owner call.
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Raw Data not available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Afterwards dataButtonClick prompts for a test until a click sets the date again.
    ''' </summary>
    Private Sub resetGmtToNothing()
        _ui.activeSelection.testHistory.gmt_date_time = Nothing
    End Sub
    Private Function GetListOfMLocIDs(ByVal userSelection() As FarPoint.Win.Spread.Model.CellRange) As List(Of String)
        Dim ListOfMLocIDs As New List(Of String)
        Try
            ' Only the first range is checked. A whole column has a positive ColumnCount and a
            ' RowCount of -1, so it is rejected with a message and Nothing is returned.
            If (userSelection(0).ColumnCount > 0) And (userSelection(0).RowCount < 0) Then
                MessageBox.Show(MultiLang.Translate("You cannot select entire columns. Please select measured data only."), MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ListOfMLocIDs = Nothing
                Exit Try
            End If
            ''The correct way to code for number of selected rows is to use let.rowcount().
            ''However this was not working in for all cases.
            ''By checking for a row not visible and setting count to a temp variable the correct values were returned in all cases.
            Dim temp As Object
            For i As Integer = 0 To userSelection.Length - 1
                ' Later whole-column ranges have a RowCount of -1, so this loop runs zero times
                ' for them. For example, Row=3 and RowCount=2 reads sheet rows 3 and 4 and skips
                ' any hidden row. Overlapping ranges add the same ID again.
                For row_id As Integer = 0 To userSelection(i).RowCount - 1
                    Dim sheet_row As Integer = row_id + userSelection(i).Row
                    If (_memberSpreadSender.Sheets(0).rows(sheet_row)).Visible = True Then
                        temp = _memberSpreadSender.Sheets(0).Rows(sheet_row).Tag
                        ListOfMLocIDs.Add(temp.belmemex_mloc_id)
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any failure returns Nothing rather than a partial list. This includes an empty
            ' selection or a row tag without belmemex_mloc_id.
            ListOfMLocIDs = Nothing
        End Try
        Return ListOfMLocIDs
    End Function

    ''' <summary>
    ''' Collects the row-0 Tag of each visible selected column as a string, in selection order,
    ''' without removing duplicates. Any exception is reported and Nothing is returned.
    ''' </summary>
    Private Function GetListOfSelectionDates(ByVal userSelection() As FarPoint.Win.Spread.Model.CellRange) As List(Of String)
        Try
            Dim ss As FarPoint.Win.Spread.SheetView
            Dim fpSpread1 As FarPoint.Win.Spread.FpSpread
            fpSpread1 = _memberSpreadSender
            ss = fpSpread1.ActiveSheet
            Dim ListOfSelectedDates As New List(Of String)
            Dim date_string As String
            For i As Integer = 0 To userSelection.Length - 1
                ' entire row has been selected
                If (userSelection(i).Column = -1) AndAlso (userSelection(i).ColumnCount = -1) Then
                    ' A whole-row range contributes every visible column, starting from column 0.
                    For c As Integer = 0 To ss.Columns.Count - 1
                        If Not isColumnHidden(c) Then
                            date_string = CType((ss.Cells(0, c).Tag), String)
                            ListOfSelectedDates.Add(date_string)
                        End If
                    Next
                Else
                    ' For example, Column=2 and ColumnCount=3 covers columns 2, 3 and 4. If column
                    ' 3 is hidden, only the tags of columns 2 and 4 are added.
                    For col_id As Integer = 0 To userSelection(i).ColumnCount - 1
                        Dim sheet_col As Integer = col_id + userSelection(i).Column
                        If Not isColumnHidden(sheet_col) Then
                            date_string = CType((ss.Cells(0, col_id + userSelection(i).Column).Tag), String)
                            ListOfSelectedDates.Add(date_string)
                        End If
                    Next
                End If

            Next
            Return ListOfSelectedDates
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function
    Private Function isColumnHidden(ByVal colIndex As Integer) As Boolean
        ' An index past the last column counts as visible, so such an index is never reported as
        ' hidden.
        If colIndex > _memberSpreadSender.Sheets(0).Columns.count - 1 Then Return False
        Dim col = _memberSpreadSender.Sheets(0).Columns(colIndex)
        If col.Visible = False Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Counts the invisible columns of the stored spread's first sheet, and returns 0 while no
    ''' spread has been stored.
    ''' </summary>
    Private Function getHiddenColumnCount() As Integer
        Dim result As Integer = 0
        If Me._memberSpreadSender Is Nothing Then
            Return result
        End If
        For i As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.count - 1

            Dim col = _memberSpreadSender.Sheets(0).Columns(i)
            If col.Visible = False Then result = result + 1
        Next
        Return result
    End Function
End Class
End Namespace
