' Numeric text boxes here carry their bound data row and field in their Tag, and typed values are
' checked and written back to that row. Keystrokes are filtered on KeyPress, and the value is
' committed through setNumericTextBox when the box loses focus or Enter is released. A separate
' routine fills in default test-location items for the rows of the asset template table. The file
' also declares a combo box item wrapper, a structure of asset type identifiers and a class
' holding one field's attributes.
Option Explicit On
Imports BelteDor
Imports ZenroLinVB
Imports ZenroLin
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports EACDEF = eacDefinitions
Namespace belmemex.assetmanager
    Partial Public Class FormAddAsset
        Inherits BelmemexForm
#Region "Private Members"
#End Region

#Region "TextBoxEvents"
        ''' <summary>
        ''' The helper's answer is negated because setting Handled to True discards the keystroke,
        ''' so only characters the helper accepts reach the box.
        ''' </summary>
        Private Sub StaticTextBoxNumData_KeyPress(sender As Object, e As KeyPressEventArgs)
            Dim t As NamePlateTag = sender.tag
            Dim row As DataRow = t.row
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
        End Sub


        Private Sub StaticTextBoxNumData_LostFocus(sender As Object, e As EventArgs)
            Me.setNumericTextBox(sender)
        End Sub


        ''' <summary>
        ''' Only Enter commits here; other keys return at once, so the text is not reformatted while
        ''' the user is still typing.
        ''' </summary>
        Private Sub StaticTextBoxNumData_KeyUp(sender As Object, e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Return
            Me.setNumericTextBox(sender)
        End Sub


        ''' <summary>
        ''' The accepted range is 0 to 99999 with two decimals. Empty text clears the field to
        ''' DBNull, and rejected input puts the previous value back in the box.
        ''' </summary>
        Private Sub setNumericTextBox(sender As Object)
            Dim t As NamePlateTag = sender.tag
            Dim str_data As String = sender.Text
            Dim row As DataRow = t.row
            Dim col = t.field
            Dim old_value As String
            Dim min_value As Integer = 0
            Dim max_value As Integer = 99999
            Dim decimals As Integer = 2
            ' The old value is read before anything changes, with DBNull mapped to an empty string
            ' so that the restore paths below write a blank.
            If row(col) Is DBNull.Value Then
                old_value = ""
            Else
                old_value = CStr(row(col))
            End If
            If str_data = "" Then
                row(col) = DBNull.Value
            Else
                If _util.isNumeric(sender.Text) Then
                    ' The row receives the full parsed value while the box shows it rounded;
                    ' entering 123.456 displays 123.46 but stores 123.456.
                    Dim int As Double = MultiLang.ParseNumberToInvariantCulture(str_data)
                    ' Limit number of decimals
                    sender.text = FormatNumber(int, decimals)
                    ' For an out-of-range value the flag is cleared and the user is told the
                    ' limits before the old value is shown again.
                    If int < min_value Or int > max_value Then
                        _showOutOfRangePopUp = False
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", min_value, max_value), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If old_value <> "" Then
                            sender.text = FormatNumber(old_value, decimals)
                        End If
                    Else
                        _showOutOfRangePopUp = True
                    End If
                    ' Only in-range values reach the row; for example, 100000 is above 99999, so
                    ' the text reverts to the stored string and the row stays unchanged.
                    If int < min_value Then
                        sender.text = old_value
                    ElseIf int > max_value Then
                        sender.text = old_value
                    Else
                        row(col) = int
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                    sender.Text = old_value
                End If
            End If
        End Sub
#End Region
#Region "Load Page Logic"
        ''' <summary>
        ''' For each row, this takes the first displayed item with type 0, excite type 0 and
        ''' ordering -1 that matches the row's section and tech class. An item with the requested
        ''' has_drive value is preferred, otherwise one with the opposite value. The items list is
        ''' loaded once and cached, and rows with no match keep their current item.
        ''' </summary>
        Private Sub setTestLocationNotAssigned(Optional has_drive As Integer = 0)
            Try
                If IsNothing(_pdmatestLocationItems) Then _pdmatestLocationItems = PdO.getTestLocationItemsList
                Dim not_has_drive As Integer
                ' Any nonzero has_drive gives a fallback of 0; for example, has_drive=2 searches
                ' for 2 first and then for 0.
                If has_drive = 0 Then
                    not_has_drive = 1
                Else
                    not_has_drive = 0
                End If
                Dim sa() As DataRow
                For Each row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows
                    sa = _pdmatestLocationItems.Tables(0).Select("display=1 and test_loc_type_id=0 and excite_type=0 and ordering_seq=-1 and has_drive=" & CStr(has_drive) & " and belmemex_as_sect_id=" & row("belmemex_as_sect_id") & " and belmemex_tech_class_id=" & row("belmemex_tech_class_id"))
                    If sa.Length > 0 Then
                        row("test_loc_item_id") = sa(0)("test_loc_item_id")
                    Else
                        sa = _pdmatestLocationItems.Tables(0).Select("display=1 and test_loc_type_id=0 and excite_type=0 and ordering_seq=-1 and has_drive=" & CStr(not_has_drive) & " and belmemex_as_sect_id=" & row("belmemex_as_sect_id") & " and belmemex_tech_class_id=" & row("belmemex_tech_class_id"))
                        If sa.Length > 0 Then
                            row("test_loc_item_id") = sa(0)("test_loc_item_id")
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
#End Region
        ''' <summary>
        ''' ToString returns the name, so a combo box lists the name while the tag carries the
        ''' associated object.
        ''' </summary>
        Public Class dynamicCBItem
            Public _itemName As String
            Public _itemTag As Object
            Public Sub New(item_name As String, item_tag As Object)
                _itemName = item_name
                _itemTag = item_tag
            End Sub

            Public Overrides Function ToString() As String
                Return _itemName
            End Function

        End Class


        Private Structure AsType
            Public As_Type_Code As String
            Public belmemex_as_type_id As String
            Public as_db_id As String
            Public as_db_site As String
        End Structure

    End Class

    ''' <summary>
    ''' Holds one field's grouping, order, values, update, requirement and drive flags, and its
    ''' source DataRow.
    ''' </summary>
    Public Class FieldsStructure
        Public group_id As String
        Public ordering_seq As Integer
        Public name As String
        Public data_value As String
        Public display_value As String
        Public list_style As String
        Public belmemex_np_ref_id As String
        Public upDateAble As Boolean
        Public isRequired As Integer
        Public euType As String
        Public dataBaseDataType As String
        Public recordNum As String
        Public row As DataRow
        Public isDriveDependent As Boolean
        Public driveEnabledState As Integer
        Public ancTypeCode As Integer
    End Class


End Namespace
