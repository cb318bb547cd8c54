' Handles the test-history spreads on the form: formatting numbers, turning a clicked or selected
' column into the active test, deleting that test, trimming spread selections on click and
' switching menu entries on or off by their text. The shared state is _memberSpreadSender, the
' spread last set by selectFirstItemInSpread or a cell click. The click handler needs it set
' before it does anything. Deletion and graph selection both read the test's GMT time from the Tag
' of row 0 in the chosen column. That value is copied into _gmtDateTime and the active selection
' before setActiveSelection runs.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports AssetManager.UserInterface
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
    Inherits BelmemexForm

#Region "Class Member Declarations"


#End Region 'Class Member Declarations

    ''' <summary>
    ''' Formats with decimal_point digits after the point, so 3.14159 with 2 gives "3.14". If
    ''' FormatNumber throws, the number itself is returned, converted to a string.
    ''' </summary>
    Public Shared Function DecimalFormat(ByVal original_num As Single, ByVal decimal_point As Integer) As String
        Try
            Return FormatNumber(original_num, decimal_point)
        Catch ex As Exception
            Return original_num
        End Try
    End Function

    ''' <summary>
    ''' Builds a pattern with one "#" per decimal point, so 3 gives ".###" and 0 or a negative count
    ''' gives ".".
    ''' </summary>
    Public Shared Function BuildDecimalFormatString(ByVal decimal_points As Integer) As String
        Dim f_str As String = "."
        For i As Integer = 1 To decimal_points
            f_str = f_str + "#"
        Next
        Return f_str
    End Function


    ''' <summary>
    ''' Deletion goes through confirmation, then column resolution, then deleteTest. The resolution
    ''' step is needed because deleteTest acts on the time that showSelectedColumnGraph places in
    ''' the active selection.
    ''' </summary>
    Private Sub deleteSelectedTest()
        If _memberSpreadSender Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column to Delete"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            If (MessageBox.Show(MultiLang.Translate("Are you sure you want to delete this test?"), MultiLang.Translate("Delete Test?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)) = Windows.Forms.DialogResult.No Then
                Return
            End If

            If Not showSelectedColumnGraph(_memberSpreadSender) Then
                MessageBox.Show(MultiLang.Translate("Please select a valid test."), MultiLang.Translate("Set Baseline"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' A True result from deleteTest returns at once, with no success message and no
            ' reload.
            If deleteTest() Then
                Return
            End If
            MessageBox.Show(MultiLang.Translate("The Selected Test has been Deleted"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("The Delete Selection has Failed!"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' This line is reached after a successful delete or a caught failure, and it reloads the
        ' history for the current combo selection and test type.
        start(_comboSelection, _ui.activeSelection.testHistory.test_type_id)

    End Sub

    Private Function showSelectedColumnGraph(ByVal sender As Object) As Boolean
        Try
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Only the first selection range is used. A negative Column, as when whole rows are
            ' selected, gives no test column to read.
            Dim range As CellRange = _memberSpreadSender.ActiveSheet.GetSelection(0)
            If range Is Nothing Then Return False
            If range.Column < 0 Then Return False

            _gmtDateTime = _memberSpreadSender.ActiveSheet.Cells(0, range.Column).Tag

            _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, range.Column).Tag

            setActiveSelection(_rightTabAttribs)

            Return True
        Catch ex As Exception
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Defaults the selection to the test in column 0 of the first sheet. If that tag cannot be
    ''' read, nothing changes, including the remembered spread.
    ''' </summary>
    Private Sub selectFirstItemInSpread(ByVal right_tab_attribs As belmemexTechSummaryAttribs)
        Dim t As String
        Try
            t = right_tab_attribs.spreadRef.Sheets(0).Cells(0, 0).Tag

        Catch ex As Exception
            Return
        End Try
        _gmtDateTime = t
        _ui.activeSelection.testHistory.gmt_date_time = t

        _memberSpreadSender = right_tab_attribs.spreadRef
    End Sub


    ''' <summary>
    ''' Does nothing until a spread has been remembered. After that, every click replaces the
    ''' remembered spread with the clicked one.
    ''' </summary>
    Private Sub FpSpread_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)
        If _memberSpreadSender Is Nothing Then Return

        Dim thisRange As FarPoint.Win.Spread.Model.CellRange
        ' Selections are read from the clicked sender, which then replaces the remembered spread.
        Dim range() As FarPoint.Win.Spread.Model.CellRange = CType(sender, FpSpread).ActiveSheet.GetSelections()

        _memberSpreadSender = sender
        _memberSpreadEvent = e

        ' A click in column 0 only records the sender and event; it changes neither the active
        ' test nor the selection.
        If e.Column = 0 Then
            Return
        End If

        ' update time field for the associated table...
        _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, e.Column).Tag
        setActiveSelection(_rightTabAttribs)

        ' Clicking the corner where both headers meet clears all selection.
        If e.ColumnHeader And e.RowHeader Then
            _memberSpreadSender.ActiveSheet.ClearSelection()
        ElseIf e.ColumnHeader Then
            For Each thisRange In range
                ' ignore...
                If thisRange.Row = -1 And thisRange.RowCount = -1 Then

                ElseIf Not (thisRange.Column = -1 And thisRange.ColumnCount = -1) Then
                    _memberSpreadSender.ActiveSheet.RemoveSelection(thisRange.Row, thisRange.Column, thisRange.RowCount, thisRange.ColumnCount)

                End If
            Next
        ElseIf e.RowHeader Then
            For Each thisRange In range
                ' ignore...
                If thisRange.Row = -1 And thisRange.RowCount = -1 Then

                ElseIf Not (thisRange.Column = -1 And thisRange.ColumnCount = -1) Then
                    _memberSpreadSender.ActiveSheet.RemoveSelection(thisRange.Row, thisRange.Column, thisRange.RowCount, thisRange.ColumnCount)

                End If
            Next
        Else
            ' On a plain cell click the opposite happens: whole-column and whole-row ranges are
            ' removed and cell blocks are kept.
            For Each thisRange In range

                If thisRange.Row = -1 And thisRange.RowCount = -1 Then 'entire column(s) selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(thisRange.Row, thisRange.Column, thisRange.RowCount, thisRange.ColumnCount)
                ElseIf thisRange.Column = -1 And thisRange.ColumnCount = -1 Then 'entire row(s) are selected
                    _memberSpreadSender.ActiveSheet.RemoveSelection(thisRange.Row, thisRange.Column, thisRange.RowCount, thisRange.ColumnCount)
                Else 'cells are selected

                End If

            Next

            ' Row -1 puts the active cell at the clicked column without choosing a row.
            _memberSpreadSender.ActiveSheet.SetActiveCell(-1, e.Column)
        End If

    End Sub

    Private Sub FpSpread_SelectionChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs)
        ' The outline is drawn on the remembered spread, not on the sender of this event.
        OutlineCrossSection(_memberSpreadSender)

        If _ui.activeSelection.appMode = AppMode.curveSelection Then
            SetActiveMenuItem()
        End If

    End Sub

    ''' <summary>
    ''' Matches menu and sub-menu text after trimming and ignoring case. Any non-zero enable_button
    ''' enables and zero disables.
    ''' </summary>
    Private Sub disableMenuButton(ByVal enable_button As Integer, ByVal menu_name As String, Optional ByVal sub_menu_name As String = "")
        Dim i As Integer
        Dim sub_name As String
        For i = 0 To _menuBar.Items.Count - 1
            Dim name As String = _menuBar.Items(i).Text.Trim()
            If name.ToLower() = menu_name.ToLower() Then
                Exit For
            End If
        Next

        Dim menu_item As ToolStripMenuItem
        ' With no sub-menu name the top-level item is enabled or disabled by enable_button.
        If sub_menu_name = "" Then
            _menuBar.Items(i).Enabled = (enable_button <> 0)
            Return
        End If

        ' When a sub-menu is named, the top-level item must be a ToolStripMenuItem for this cast
        ' to succeed. Only the first matching sub-item is changed.
        menu_item = CType(_menuBar.Items(i), ToolStripMenuItem)
        sub_name = ""
        For i = 0 To menu_item.DropDownItems.Count - 1
            sub_name = menu_item.DropDownItems(i).Text.Trim()
            If sub_name.ToLower() = sub_menu_name.ToLower() Then
                If enable_button = 0 Then
                    menu_item.DropDownItems(i).Enabled = False
                Else
                    menu_item.DropDownItems(i).Enabled = True
                End If
                Exit For
            End If
        Next
    End Sub


End Class
End Namespace
