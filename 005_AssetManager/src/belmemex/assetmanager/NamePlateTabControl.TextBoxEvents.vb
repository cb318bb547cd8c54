' Event handlers that write edits from nameplate text boxes back into the DataRow and field named
' by each box's Tag. Each commit reads the stored value (DBNull read as empty), writes the new
' text or DBNull, sets lc_IsPending to 2 in client mode or 0 otherwise, and raises _dataChanged.
' Numeric boxes check min_value and max_value, with a decimal-shifting rule for eu_type_code 248,
' while character boxes treat those columns as length bounds. Pressing Return commits the same way
' as losing focus and clears _showOutOfRangePopUp, so the next LostFocus range check skips its
' message once. KeyPress handlers filter keystrokes before the text changes.
Option Explicit On

Imports System.Data.SqlClient
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports belmemex
Imports belmemex.util


Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits TabControl

    ''' <summary>
    ''' Commits free-text asset fields. The sender is late-bound and its Tag must expose row and
    ''' field members; Text and Tag are read before the ReadOnly check, so even skipped boxes need a
    ''' valid Tag.
    ''' </summary>
    Private Sub TextBoxAsset_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim sValue As String = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field
        If sender.ReadOnly Then
            Exit Sub
        End If
        Dim oldValue As String
        ' DBNull is read as an empty string, so an empty box over a null field compares equal and
        ' nothing is marked changed.
        If TypeOf (row(field)) Is DBNull Then
            oldValue = ""
        Else
            oldValue = CStr(row(field))
        End If
        ' Only a real difference is written: stored "ABC" with text "ABC" leaves the row, pending
        ' flag and _dataChanged untouched.
        If oldValue <> sValue Then
            ' Clearing the box stores DBNull rather than an empty string, keeping the same
            ' empty-equals-null rule on the next comparison.
            If sValue = "" Then
                row(field) = DBNull.Value
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
            Else
                row(field) = sValue
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits numeric nameplate values on focus loss and also raises _numDataChanged, which the
    ''' asset and character handlers never set.
    ''' </summary>
    Private Sub TextBoxNumData_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim ntbTag As NamePlateTag = sender.tag
        Dim sValue As String = sender.Text
        Dim row As DataRow = ntbTag.row
        Dim field As String = ntbTag.field
        Dim oldValue As String
        If TypeOf (row(field)) Is DBNull Then
            oldValue = ""
        Else
            oldValue = CStr(row(field))
        End If
        If oldValue <> sValue Then
            If sValue = "" Then
                row(field) = DBNull.Value
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
                _numDataChanged = True
            Else
                ' Text is parsed to an invariant-culture Double and the box is immediately
                ' reformatted to the row's decimal_point places, before any range check.
                If _util.isNumeric(sender.Text) Then
                    Dim dValue As Double = MultiLang.ParseNumberToInvariantCulture(sValue)
                    sender.text() = FormatNumber(dValue, row("decimal_point"))
                    ' Or evaluates both comparisons. The message is skipped for eu_type_code 248
                    ' or when a preceding Return keypress already cleared _showOutOfRangePopUp.
                    If dValue < row("min_value") Or dValue > row("max_value") Then
                        If _showOutOfRangePopUp And Not (row("eu_type_code") = 248) Then
                            MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", row("min_value"), row("max_value")), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        _showOutOfRangePopUp = True
                        ' Type 248 shifts the decimal point until the value fits. With max 100,
                        ' 2500 becomes 250 then 25. With min 10, 0.5 becomes 5 then 50. With min
                        ' 10 and max 20, 5 jumps to 50, still out of range, and is reverted below.
                        If row("eu_type_code") = 248 Then
                            If dValue > row("max_value") Then
                                Do While dValue > row("max_value")
                                    dValue = dValue / 10
                                Loop
                            Else
                                ' Zero or less times ten never reaches the minimum; the loop would never end.
                                If dValue > 0 Then
                                    Do While dValue < row("min_value")
                                        dValue = dValue * 10
                                    Loop
                                End If
                            End If
                            sender.text() = FormatNumber(dValue, row("decimal_point"))
                        Else
                            ' Other types show the old value reformatted. If there was no old
                            ' value, the rejected text stays until the check below.
                            If oldValue <> "" Then
                                sender.text() = FormatNumber(oldValue, row("decimal_point"))
                            End If
                        End If
                    End If

                    ' Range is checked again after any scaling. A still-out-of-range value
                    ' restores the raw stored text, not the formatted one, and leaves the row
                    ' unchanged.
                    If dValue < row("min_value") Then
                        sender.text = oldValue
                    ElseIf dValue > row("max_value") Then
                        sender.text = oldValue
                    Else
                        row(field) = dValue
                        If _ui.activeSelection.appMode = AppMode.Client Then
                            ' In client mode an existing pending state of 1 is kept. Only this
                            ' handler preserves it; every other commit overwrites lc_IsPending
                            ' directly.
                            If Not row("lc_IsPending") = 1 Then
                                row("lc_IsPending") = 2
                            End If
                        Else
                            row("lc_IsPending") = 0
                        End If
                        ' For an_type_code "16" on an asset whose first asset row has as_type_code
                        ' 737, the value is mirrored into _osTB's text and its row's data_value.
                        ' _npSpeedChanged is raised, and DoEvents lets queued UI messages run
                        ' before returning.
                        If row("an_type_code") = "16" And _assetDS.Tables("asset").Rows(0)("as_type_code") = 737 Then
                            'setting the os_timestamp textbox before populating assetDS
                            If _osTB IsNot Nothing Then
                                _osTB.Text = FormatNumber(dValue, row("decimal_point"))
                                _osTB.Tag.row("data_value") = dValue
                                _npSpeedChanged = True
                                Application.DoEvents()
                            End If

                        End If

                        _dataChanged = True
                        _numDataChanged = True
                    End If
                Else
                    ' Non-numeric text is rejected with a message and the stored value is put
                    ' back.
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"), MultiLang.Translate("Non-Numeric Value"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sender.Text = oldValue
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits character fields on focus loss. min_value acts as a minimum length: shorter entries
    ''' are silently reverted and not written.
    ''' </summary>
    Private Sub TextBoxChrData_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim ntbTag As NamePlateTag = sender.tag
        Dim sValue As String = sender.Text
        Dim row As DataRow = ntbTag.row
        Dim field As String = ntbTag.field
        Dim oldValue As String
        If TypeOf (row(field)) Is DBNull Then
            oldValue = ""
        Else
            oldValue = CStr(row(field))
        End If
        If oldValue <> sValue Then
            If sValue = "" Then
                row(field) = DBNull.Value
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
            Else
                ' Any exception from comparing the length with min_value or from writing the field
                ' shows "Invalid Entry" and restores the stored text.
                Try
                    If sValue.Length < row("min_value") Then
                        sender.text = oldValue
                    Else
                        row(field) = sValue
                        If _ui.activeSelection.appMode = AppMode.Client Then
                            row("lc_IsPending") = 2
                        Else
                            row("lc_IsPending") = 0
                        End If
                        _dataChanged = True
                    End If
                Catch ex As Exception
                    MessageBox.Show(MultiLang.Translate("Invalid Entry"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sender.Text = oldValue
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits numeric values on Return. Unlike LostFocus there is no old/new comparison, so
    ''' pressing Return on unchanged text still writes the row and raises _dataChanged.
    ''' </summary>
    Private Sub TextBoxNumData_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Return Then
            Dim ntbTag As NamePlateTag = sender.tag
            Dim sValue As String = sender.Text
            Dim row As DataRow = ntbTag.row
            Dim field As String = ntbTag.field
            Dim oldValue As String
            If TypeOf (row(field)) Is DBNull Then
                oldValue = ""
            Else
                oldValue = CStr(row(field))
            End If
            If sValue = "" Then
                row(field) = DBNull.Value
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
            Else
                If _util.isNumeric(sender.Text) Then
                    Dim dValue As Double = MultiLang.ParseNumberToInvariantCulture(sender.Text)
                    sender.text() = FormatNumber(dValue, row("decimal_point"))

                    If dValue < row("min_value") Or dValue > row("max_value") Then
                        ' Clearing the flag tells the LostFocus handler that this range message
                        ' was already handled, so it does not show it a second time.
                        _showOutOfRangePopUp = False
                        If Not row("eu_type_code") = 248 Then
                            MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", row("min_value"), row("max_value")), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If row("eu_type_code") = 248 Then
                            If dValue > row("max_value") Then
                                Do While dValue > row("max_value")
                                    dValue = dValue / 10
                                Loop
                            Else
                                If dValue > 0 Then
                                    Do While dValue < row("min_value")
                                        dValue = dValue * 10
                                    Loop
                                End If
                            End If
                            sender.text() = FormatNumber(dValue, row("decimal_point"))
                        Else
                            If oldValue <> "" Then
                                sender.text() = FormatNumber(oldValue, row("decimal_point"))
                            End If
                        End If
                    Else
                        ' An in-range entry re-enables the LostFocus range message.
                        _showOutOfRangePopUp = True
                    End If

                    If dValue < row("min_value") Then
                        sender.text = oldValue
                    ElseIf dValue > row("max_value") Then
                        sender.text = oldValue
                    Else
                        row(field) = dValue
                        ' Here lc_IsPending 1 is overwritten with 2 in client mode, unlike the
                        ' LostFocus path.
                        If _ui.activeSelection.appMode = AppMode.Client Then
                            row("lc_IsPending") = 2
                        Else
                            row("lc_IsPending") = 0
                        End If
                        _dataChanged = True
                        ' Logic for calculating HP to KW
                        If row("an_db_site") = "0000000000000000" And row("an_db_id") = 1 And row("an_type_code") = 96 Then
                            Dim chVal As Single = dValue * 0.746
                            Dim destTB As TextBox = FindNumTextBox("0000000000000000", 1, 61)
                            UpdateCalculatedNamePlateField(destTB, chVal)
                        ElseIf row("an_db_site") = "0000000000000000" And row("an_db_id") = 1 And row("an_type_code") = 61 Then
                            Dim chVal As Single = dValue * 1.341
                            Dim destTB As TextBox = FindNumTextBox("0000000000000000", 1, 96)
                            UpdateCalculatedNamePlateField(destTB, chVal)
                        End If
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"), MultiLang.Translate("Non-Numeric Value"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sender.Text = oldValue
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits character fields on Return with the same length and error handling as the LostFocus
    ''' handler, but without the old/new comparison, so an unchanged entry is still written.
    ''' </summary>
    Private Sub TextBoxChrData_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Return Then
            Dim ntbTag As NamePlateTag = sender.tag
            Dim sValue As String = sender.Text
            Dim row As DataRow = ntbTag.row
            Dim field As String = ntbTag.field
            Dim oldValue As String
            If TypeOf (row(field)) Is DBNull Then
                oldValue = ""
            Else
                oldValue = CStr(row(field))
            End If
            If sValue = "" Then
                row(field) = DBNull.Value
                If _ui.activeSelection.appMode = AppMode.Client Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
                _dataChanged = True
            Else
                Try
                    If sValue.Length < row("min_value") Then
                        sender.text = oldValue
                    Else
                        row(field) = sValue
                        If _ui.activeSelection.appMode = AppMode.Client Then
                            row("lc_IsPending") = 2
                        Else
                            row("lc_IsPending") = 0
                        End If
                        _dataChanged = True
                    End If
                Catch ex As Exception
                    MessageBox.Show(MultiLang.Translate("Invalid Entry"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sender.Text = oldValue
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' e.Handled is the negation of the charting helper's result, so a key is swallowed whenever
    ''' the helper returns False. The row's decimal_point is passed to limit the fraction digits.
    ''' </summary>
    Private Sub TextBoxNumData_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim ntbTag As NamePlateTag = sender.tag
        Dim row As DataRow = ntbTag.row

        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , row("decimal_point"))

    End Sub

    Private Sub TextBoxChrData_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim ntbTag As NamePlateTag = sender.tag
        Dim sValue As String = sender.text
        Dim row As DataRow = ntbTag.row
        Dim field As String = ntbTag.field
        ' max_value acts as a maximum length: once the text reaches it, printable keys are
        ' blocked, while control characters such as Backspace still pass.
        If (sValue.Length >= row("max_value")) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

End Class
End Namespace
