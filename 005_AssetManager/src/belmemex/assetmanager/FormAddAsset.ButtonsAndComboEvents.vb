Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing
Imports System.Data.SqlClient

Imports System.ComponentModel
Imports belmemex.util
Imports belmemex.entities
Imports FarPoint.Win.Spread
Imports belmemex.BLL
Imports Belmemex

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits BelmemexForm

#Region "Variables"

    Private _charting As Object

#End Region


#Region "Update Click"

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            ' OK only saves when the first row of the "asset" table has a name in user_tag_ident
            ' and stringSanitizer.IsValidString accepts it. A null name or a rejected string shows
            ' the same message and leaves the dialog open.
            If _dsAssetTemplate.Tables("asset").Rows(0).Item("user_tag_ident") Is DBNull.Value Then
                MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf Not stringSanitizer.IsValidString(_dsAssetTemplate.Tables("asset").Rows(0).Item("user_tag_ident")) Then
                MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The dialog closes only when AddAsset returns True. A False result or an exception
            ' keeps it open so the entry can be corrected.
            If AddAsset() Then
                Me.Close()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while adding the asset"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Cancel Click"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

#End Region

#Region "Update Click"

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' Apply saves but keeps the dialog open whatever AddAsset returns, and runs no name check
        ' before saving.
        AddAsset()

    End Sub

#End Region


#Region "Process Textboxes, Masked Edits, and Combo Boxes"

#Region "ComboBoxNum0 KeyUp Event"
    'the value typed in the combobox will go into the row(field) data as a number
    Private Sub ComboBoxNum0_KeyUp(sender As Object, e As KeyEventArgs)

        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' capture the tag then row, update row into tag
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field

        Dim row_field As String = row(field).ToString()
        Dim text As String = sender.text

        'if string passed in is numeric it is converted to Double
        If _util.isNumeric(text) Then

            Dim value As Double = MultiLang.ParseNumberToInvariantCulture(text)

            'allow the change if it is within the Lower bounds and upper bounds..
            If value < row("min_value") Then
                sender.text = row_field

            ElseIf value > row("max_value") Then
                sender.text = row_field

            Else
                row(field) = value
            End If

        Else

            ' Only non-numeric text gets a message. Out-of-range numbers are reverted silently.
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = row_field

        End If

    End Sub
#End Region
#Region "ComboBoxChr0 KeyUp Event"
    'the value typed in the combobox will go into the row(field) data as a string
    Private Sub ComboBoxChr0_KeyUp(sender As Object, e As KeyEventArgs)

        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' capture the tag then row, update row into tag
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field


        Dim row_field As String = row(field).ToString()
        Dim text As String = sender.text

        Try
            ' Only the minimum length is checked here. Text shorter than min_value puts the old
            ' value back.
            If text.Length() < row("min_value") Then
                sender.text = row_field

            Else
                row(field) = text
            End If

        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Please enter a Character Value"))
            sender.Text = row_field

        End Try

    End Sub
#End Region
#Region "ComboBoxNum0 SelectedIndexChanged Event"
    'the selection index changes so the row(field) will get the value chosen
    Private Sub ComboBoxNum0_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        'as data row of the key and value lookup chosen in the combobox
        Dim sel As DataRow = CType(sender.SelectedItem.Tag, DataRow)

        If sel Is Nothing Then

            row(field) = DBNull.Value

        Else
            ' This numeric combo stores the lookup's np_value_id as a number.
            row(field) = MultiLang.ParseNumberToInvariantCulture(sel("np_value_id"))

        End If

    End Sub
#End Region
#Region "ComboBoxChr0 SelectedIndexChanged Event"
    'the selection index changes so the row(field) will get the value chosen
    Private Sub ComboBoxChr0_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        'as data row of the key and value lookup chosen in the combobox
        Dim sel As DataRow = CType(sender.SelectedItem.Tag, DataRow)

        If sel Is Nothing Then

            row(field) = DBNull.Value

        Else
            ' The id is stored as it comes from the lookup, without numeric parsing.
            row(field) = sel("np_value_id")

        End If

    End Sub
#End Region
#Region "ComboBoxNum2 SelectedIndexChanged Event"
    'the selection index changes so the row(field) will get the value chosen
    Private Sub ComboBoxNum2_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        'as data row of the key and value lookup chosen in the combobox
        Dim sel As DataRow = CType(sender.SelectedItem.Tag, DataRow)

        If sel Is Nothing Then

            row(field) = DBNull.Value

        Else
            ' Unlike ComboBoxNum0, this combo stores the displayed np_value, not its id.
            row(field) = MultiLang.ParseNumberToInvariantCulture(sel("np_value"))

        End If


    End Sub
#End Region
#Region "ComboBoxChr2 SelectedIndexChanged Event"
    'the selection index changes so the row(field) will get the value chosen
    Private Sub ComboBoxChr2_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        'as data row of the key and value lookup chosen in the combobox
        Dim sel As DataRow = CType(sender.SelectedItem.Tag, DataRow)

        If sel Is Nothing Then

            row(field) = DBNull.Value

        Else
            row(field) = sel("np_value_id")

        End If

    End Sub
#End Region

#Region "ComboBoxNum0 KeyPress Event"
    'this event filters out any characters that are not numeric if the master table is numeric
    Private Sub ComboBoxNum0_KeyPress(sender As Object, e As KeyPressEventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row

        ' The helper's result is negated, so a True return lets the key through. The row's
        ' decimal_point setting is passed along.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , row("decimal_point"))

    End Sub
#End Region
#Region "ComboBoxChr0 KeyPress Event"
    'this event filters out any characters that are greater than the character length if the master table is a string
    Private Sub ComboBoxChr0_KeyPress(sender As Object, e As KeyPressEventArgs)

        Dim text As String = sender.Text
        Dim row As DataRow = sender.tag.row

        If text.Length() >= row("max_value") And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True

        End If

    End Sub
#End Region
#Region "ComboBoxNum0 LostFocus Event"
    'this event filters out any values outside the upper and lower bounds of the master table
    Private Sub ComboBoxNum0_LostFocus(sender As Object, e As EventArgs)

        ' only want to capture lost focus here, not focus changing from combo box to text box
        If sender.ContainsFocus = True Then
            Exit Sub

        End If

        Dim tag As NamePlateTag = sender.tag
        Dim text As String = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim row_field As String

        ' A null field is shown as "" so it can be put back into the text if the entry is
        ' rejected.
        If row(field) Is DBNull.Value Then
            row_field = ""

        Else
            row_field = row(field)

        End If


        If text = "" Then
            ' The row is only written when it still holds a value, so an empty field that is
            ' already null is not written again.
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value

            End If

        Else
            If _util.isNumeric(sender.Text) Then
                Dim value As Double = MultiLang.ParseNumberToInvariantCulture(text)

                ' ensure value within range
                If value < row("min_value") Then
                    sender.text = row_field

                ElseIf value > row("max_value") Then
                    sender.text = row_field

                Else
                    row(field) = value
                End If

            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = row_field

            End If

        End If

    End Sub
#End Region
#Region "ComboBoxChr0 LostFocus Event"
    'this event filters out any values below the lower bound of the master table
    Private Sub ComboBoxChr0_LostFocus(sender As Object, e As EventArgs)

        ' only want to capture lost focus here, not focus changing from combo box to text box
        If sender.ContainsFocus = True Then
            Exit Sub

        End If

        Dim tag As NamePlateTag = sender.tag
        Dim text As String = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim row_field As String

        If row(field) Is DBNull.Value Then
            row_field = ""

        Else
            row_field = row(field)

        End If


        If text = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value

            End If

        Else

            Try
                ' ensure value within range
                If text.Length() < row("min_value") Then
                    sender.text = row_field

                Else
                    row("data_value") = text

                End If

            Catch ex As System.Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = row_field

            End Try

        End If

    End Sub
#End Region

#End Region


#Region "Text Box Event Handlers"


    Private Sub TextBoxAsset_KeyUp(sender As Object, e As KeyEventArgs)

        If e.KeyCode <> Keys.Enter Then Exit Sub

        Dim value As String = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field

        ' Read-only boxes never write to the row.
        If sender.ReadOnly Then Exit Sub

        Dim row_field As String

        If row(field) Is DBNull.Value Then
            row_field = ""

        Else
            row_field = row(field)

        End If

        ' Clearing the box stores DBNull, not an empty string.
        If value = "" Then
            row(field) = DBNull.Value

        Else
            Dim numeric_type As System.Type = row.Table.Columns(field).DataType
            ' The limit comes from the column's .NET type, not from any nameplate table. For an
            ' Int16 column, "40000" is above 32767, so a message is shown and the row keeps its
            ' old value.
            Dim max_value_string As String = getNumericTypeMaxValue(numeric_type.Name)
            ' Types with no case below, such as String, have no limit and the text is stored as
            ' typed.
            If max_value_string = "" Then
                row(field) = value
                Exit Sub
            End If
            Try
                'checking field maximum values from names not to use any specific field table as validation
                If CULng(value) > CULng(max_value_string) Then
                    MessageBox.Show(MultiLang.TranslateFormat("The value cannot be greater than {0}", max_value_string), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    row(field) = value
                End If
            Catch ex As Exception
                Try
                    row(field) = value
                Catch
                    MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                End Try
            End Try
        End If

    End Sub

    Private Function getNumericTypeMaxValue(numeric_type_name As String) As String
        Dim max_text_value As String = ""
        Try
            ' The match is on Type.Name, so it is case-sensitive. Int16 gives "32767" and Int32
            ' gives "2147483647".
            Select Case numeric_type_name
                Case "Int16"
                    max_text_value = CInt(Short.MaxValue)
                Case "Int32"
                    max_text_value = CInt(Integer.MaxValue)
                Case "Int64"
                    max_text_value = CStr(Long.MaxValue)
                Case "Double"
                    max_text_value = CStr(Double.MaxValue)
                Case "Single"
                    max_text_value = CStr(Single.MaxValue)
                Case "UInt32"
                    max_text_value = CStr(UInt32.MaxValue)
                Case "UInt64"
                    max_text_value = CStr(UInt64.MaxValue)
                Case "UInt16"
                    max_text_value = CStr(UInt16.MaxValue)
                Case Else
                    max_text_value = ""
            End Select
        Catch ex As Exception
            max_text_value = ""
        End Try
        Return max_text_value
    End Function


    Private Sub TextBoxAsset_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        'a value that only allows numeric values to be entered (int32 only)

        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field.ToLower()
        'this is for criticality
        Select Case field
            Case "lc_criticality"
                ' At four characters every key except backspace is swallowed, so the field holds
                ' at most four characters.
                If sender.text.length >= 4 And Not e.KeyChar = Chr(8) Then
                    e.Handled = True
                End If
            Case "revision_number"
                ' Codes 48 to 57 are the digits 0 to 9, and Chr(8) is backspace. Any other key is
                ' swallowed.
                If (Int(Asc(e.KeyChar)) < 48 Or Int(Asc(e.KeyChar)) > 57) And e.KeyChar <> Chr(8) Then
                    e.Handled = True
                Else
                    Dim max_text_value As String = getNumericTypeMaxValue("Int32")
                    Dim textbox_value As String = sender.Text
                    Dim new_value As String = sender.Text & e.KeyChar
                    ' Backspace can only shorten the number, so it skips the range check.
                    If e.KeyChar = Chr(8) Then Exit Sub
                    Try
                        ' The check assumes the key goes at the end of the text. For example,
                        ' "214748364" plus "8" gives 2147483648, which is above 2147483647, so the
                        ' key is rejected.
                        If CULng(new_value) > CULng(max_text_value) Then
                            e.Handled = True
                        End If
                    Catch ex As Exception
                        e.Handled = True
                    End Try
                End If
            Case Else
                'set as is
        End Select


    End Sub


    Private Sub TextBoxAsset_LostFocus(sender As Object, e As EventArgs)

        Dim text As String = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field

        If sender.ReadOnly Then Exit Sub

        Dim row_field As String

        If row(field) Is DBNull.Value Then
            row_field = ""
        Else
            row_field = row(field)
        End If

        ' An emptied box clears the field to DBNull.
        If text = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If

        Else
            ' Any non-empty text is stored here if the column accepts it.
            Try
                row(field) = text
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = row_field
            End Try
        End If
    End Sub


#End Region

End Class
End Namespace
