Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports belmemex.util
Imports ScottPlot

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits BelmemexForm

    ''' <summary>
    ''' Commits a numeric nameplate entry when the box loses focus. Empty input clears the field.
    ''' Non-numeric input is refused. An out-of-range Height entry is rescaled by powers of ten, and
    ''' any other out-of-range entry keeps its previous value.
    ''' </summary>
    Private Sub TextBoxNumData_LostFocus(sender As Object, e As System.EventArgs)
        Dim pTag As NamePlateTag = sender.tag 'Receive parent tag object which annotates corresponding data row and field
        Dim sField As String = sender.Text 'Receive user input
        Dim dr As DataRow = pTag.row
        Dim field As String = pTag.field
        Dim sDrvField As String
        ' This is captured before any write, because it is the value the box is restored to
        ' whenever the entry is refused.
        If dr(field) Is System.DBNull.Value Then sDrvField = "" Else sDrvField = CStr(dr(field)) 'Retrieve current value of object from the row field
        If sField = "" Then 'If user deletes value or provides no input, set it to db null 
            ' The field is written only when it holds a value, so an already empty field is left
            ' unchanged.
            If Not dr(field) Is System.DBNull.Value Then dr(field) = System.DBNull.Value
        ElseIf _util.isNumeric(sender.Text) Then 'Make sure the user input is a number; then to height parts: 1. see if within range, if not re-assign to nearest legal value. 2. EU conversion. if sender is a Height box (ie eu_type_code=248) then auto-out-of-parenthsis
            Dim sngFieldValue As Double = MultiLang.ParseNumberToInvariantCulture(sField)
            ' Only the displayed text is rounded; the unrounded number is what gets stored. For
            ' example, with decimal_point 1, an entry of 2.46 shows as 2.5 but stores 2.46.
            sender.text = FormatNumber(sngFieldValue, dr!decimal_point) 'Display exactly what user inputed and parse based on the corresponding decimal point

            If sngFieldValue < dr!min_value Or sngFieldValue > dr!max_value Then 'Execeeds the legal range

                If _showOutOfRangePopUp And Not dr!eu_type_code = 248 Then ' Suppress spam for out of parenthsis Height inputs
                    MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", dr!min_value, dr!max_value), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
                ' KeyUp sets this to False after it has already shown the range message, so the
                ' LostFocus that follows Enter stays quiet once. Resetting it here re-arms the
                ' message for the next entry.
                _showOutOfRangePopUp = True

                If dr!eu_type_code = 248 Then 'This is a Height NP field, doing auto-out-of-parenthsis

                    If sngFieldValue > dr!max_value Then
                        While sngFieldValue > dr!max_value
                            ' This shifts the decimal point left until the value fits. For
                            ' example, with max 10, an entry of 250 becomes 25 and then 2.5.
                            sngFieldValue = sngFieldValue / 10
                        End While
                    ElseIf sngFieldValue = "0.0" Then
                        ' Zero is taken straight to min_value, because multiplying by ten would
                        ' never raise it.
                        sngFieldValue = dr!min_value
                    Else 'The only other possiblity is sngFieldValue < dr!minvalue
                        While sngFieldValue < dr!min_value
                            ' Abs turns a negative entry positive on the first pass, so the loop
                            ' can reach min_value. For example, with min 1, an entry of 0.05
                            ' becomes 0.5 and then 5.
                            sngFieldValue = Abs(sngFieldValue * 10)
                        End While
                    End If
                    sender.text = FormatNumber(sngFieldValue, dr!decimal_point) 'User will see what it converts to instead of just resetting

                Else 'Not a Height field
                    If sDrvField <> "" Then
                        sender.text = FormatNumber(sDrvField, dr!decimal_point) 'User will see what it originally was before it failed validaition and reset
                    End If

                End If


            End If

            'One last check to see if data value is within range -- this check to if autoformat it into range succeeded, if not, just instead reset it to previous value
            If sngFieldValue < dr!min_value Then
                ' Rescaling by ten can overshoot a narrow range. For example, with min 5 and max
                ' 6, an entry of 70 becomes 7 and then 0.7, so the previous value is shown
                ' instead.
                sender.text = sDrvField
            ElseIf sngFieldValue > dr!max_value Then
                sender.text = sDrvField
            Else
                dr(field) = sngFieldValue
                'this is for when manually changing the os in the add assest form
                If dr!an_type_code = "16" And _
                   (_dsAssetTemplate.Tables("asset").Rows(0)("as_type_code") = 737) Then
                    If _osTB IsNot Nothing Then
                        ' This keeps the second box showing the same value as this field and
                        ' stores it in that box's own row.
                        _osTB.Text = sender.Text
                        _osTB.Tag.row("data_value") = sngFieldValue
                        Application.DoEvents()
                    End If
                End If

            End If
        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = sDrvField 'If user does not input a number, shows previous value and return
        End If
    End Sub

    ''' <summary>
    ''' A text field's min_value serves as a minimum length. Shorter entries silently keep the
    ''' previous text.
    ''' </summary>
    Private Sub TextBoxChrData_LostFocus(sender As Object, e As System.EventArgs)
        Dim pTag As NamePlateTag = sender.tag
        Dim sField As String = sender.Text
        Dim dr As DataRow = pTag.row
        Dim field As String = pTag.field
        Dim sDrvField As String
        If dr(field) Is System.DBNull.Value Then sDrvField = "" Else sDrvField = CStr(dr(field))

        If sField = "" Then
            If Not dr(field) Is System.DBNull.Value Then dr(field) = System.DBNull.Value
        Else
            Try
                If sField.Length < dr!min_value Then
                    sender.text = sDrvField
                Else
                    dr!data_value = sField
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = sDrvField
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This repeats the LostFocus checks when Enter is pressed, and also keeps the paired power
    ''' fields in step.
    ''' </summary>
    Private Sub TextBoxNumData_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Dim pTag As NamePlateTag = sender.tag
        Dim sFieldValue As String = sender.Text
        Dim dr As DataRow = pTag.row
        Dim field As String = pTag.field
        Dim sDrvField As String
        If dr(field) Is System.DBNull.Value Then sDrvField = "" Else sDrvField = CStr(dr(field))
        If sFieldValue = "" Then
            dr(field) = System.DBNull.Value
        Else

            If _util.isNumeric(sender.Text) Then

                Dim sngFieldValue As Double = MultiLang.ParseNumberToInvariantCulture(sFieldValue)
                sender.text = FormatNumber(sngFieldValue, dr!decimal_point)

                If sngFieldValue < dr!min_value Or sngFieldValue > dr!max_value Then

                    ' This tells the LostFocus handler that follows Enter that the range message
                    ' has already been shown.
                    _showOutOfRangePopUp = False 'Suppress extra pop-ups



                    If Not dr!eu_type_code = 248 Then ' Suppress spam for out of parenthsis Height inputs
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", dr!min_value, dr!max_value), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If


                    If dr!eu_type_code = 248 Then 'This is a Height NP field, doing auto-out-of-parenthsis
                        If sngFieldValue > dr!max_value Then
                            While sngFieldValue > dr!max_value
                                sngFieldValue = sngFieldValue / 10
                            End While
                        ElseIf sngFieldValue = 0 Then
                            sngFieldValue = dr!min_value
                        Else 'The only other possiblity is sngFieldValue < dr!minvalue
                            While sngFieldValue < dr!min_value
                                sngFieldValue = Abs(sngFieldValue * 10)
                            End While
                        End If
                        sender.text = FormatNumber(sngFieldValue, dr!decimal_point) 'User will see what it converts to instead of just resetting

                    Else 'Not a Height field
                        If sDrvField <> "" Then
                            sender.text = FormatNumber(sDrvField, dr!decimal_point) 'User will see what it originally was before it failed validaition and reset
                        End If

                    End If
                    _showOutOfRangePopUp = True
                Else
                    _showOutOfRangePopUp = True
                End If

                If sngFieldValue < dr!min_value Then
                    sender.text = sDrvField
                ElseIf sngFieldValue > dr!max_value Then
                    sender.text = sDrvField
                Else
                    dr(field) = sngFieldValue

                    If dr!an_db_site = "0000000000000000" And dr!an_db_id = 1 And
                           dr!an_type_code = 96 Then
                        ' This fills the field with an_type_code 61 from this one. For example, an
                        ' entry of 10 gives 7.46.
                        Dim nmwt As Single = sngFieldValue * 0.746
                        Dim tb As TextBox = FindNumTextBox("0000000000000000", 1, 61)
                        UpdateCalculatedNamePlateField(tb, nmwt)
                    ElseIf dr!an_db_site = "0000000000000000" And dr!an_db_id = 1 And
                        dr!an_type_code = 61 Then
                        ' This is the reverse of the factor above. For example, 7.46 gives about
                        ' 10.00, so switching between the fields keeps them consistent.
                        Dim nmwt As Single = sngFieldValue * 1.341
                        Dim tb As TextBox = FindNumTextBox("0000000000000000", 1, 96)
                        UpdateCalculatedNamePlateField(tb, nmwt)
                    End If
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = sDrvField
            End If
        End If
    End Sub

    Private Sub TextBoxChrData_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Dim pTag As NamePlateTag = sender.tag
        Dim sFieldValue As String = sender.Text
        Dim dr As DataRow = pTag.row
        Dim field As String = pTag.field
        Dim sDrvField As String
        If dr(field) Is System.DBNull.Value Then sDrvField = "" Else sDrvField = CStr(dr(field))

        If sFieldValue = "" Then
            dr(field) = System.DBNull.Value
        Else
            Try
                If sFieldValue.Length < dr!min_value Then
                    sender.text = sDrvField
                Else
                    dr!data_value = sFieldValue
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = sDrvField
            End Try
        End If
    End Sub

    Private Sub TextBoxNumData_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        Dim pTag As NamePlateTag = sender.tag
        Dim dr As DataRow = pTag.row
        ' Setting Handled to True discards the keystroke, so only characters accepted for this
        ' decimal_point reach the box.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , dr!decimal_point)
    End Sub

    Private Sub TextBoxChrData_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        Dim pTag As NamePlateTag = sender.tag
        Dim sFieldValue As String = sender.Text
        Dim dr As DataRow = pTag.row
        Dim field As String = pTag.field

        If sFieldValue.Length >= dr!max_value And Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub ManuComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        Dim c As DataRow = sender.SelectedItem.Tag
        Dim dr As DataRow = sender.tag.row
        Dim field As String = sender.tag.field
        ' This copies the same-named column from the manufacturer row attached to the chosen item.
        dr(field) = c(field)
    End Sub

    Private Sub RadioButton_SelectedChanged(sender As Object, e As System.EventArgs)
        ' Only the button whose tag is True starts a destination pick. The prompt is shown once
        ' per pick.
        If sender.tag Then
            If Not _shownChangeDestMessage Then
                MessageBox.Show(MultiLang.Translate("Select new destination segment in the Site Navigator."), MultiLang.Translate("Location Change"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                _shownChangeDestMessage = True
            End If
            _slctNewLoc = True
            UpdateLocation()
        Else
            _slctNewLoc = False
            ' Clearing the flag here lets the prompt appear again the next time a new destination
            ' is chosen.
            _shownChangeDestMessage = False
        End If

    End Sub

    Private Sub onClick_ctxMenuClear(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The DBNull value flows into DateTimePicker_ValueChanged, which then clears the field.
        _dtpGMTReceiving.Value = System.DBNull.Value
    End Sub

    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NewDate As Object = sender.Value ' New date value
        Dim dr As DataRow = sender.Tag.row ' Datarow that this object represents
        Dim field As String = sender.Tag.field ' Database field name

        Dim sOldDate As String ' old date value
        If dr(field) Is System.DBNull.Value Then sOldDate = "" Else sOldDate = CStr(dr(field))

        If NewDate Is System.DBNull.Value Then 'Preform updates accordingly
            If Not dr(field) Is System.DBNull.Value Then dr(field) = System.DBNull.Value
        Else
            ' Stored dates are always UTC. They are converted either from the local zone or from
            ' the zone named in the UI settings.
            If Me.UI.TimeZone.UseLocal Then
                NewDate = BelmemexTimeZoneInformation.ConvertDateTimeToUtc(NewDate)

            Else

                Dim ZoneInfo As TimeZoneInfo = BelmemexTimeZoneInformation.GetTimeZoneByName(Me.UI.TimeZone.tzName)
                NewDate = BelmemexTimeZoneInformation.ConvertDateTimeToUtc(NewDate, ZoneInfo)
            End If

            NewDate = (General.convertTestDateTime(NewDate, 0))
            dr(field) = NewDate

        End If

    End Sub

End Class
End Namespace
