' Builds a dialog that asks for the values missing from a list of missingNumCharEntry items and
' writes the answers into the import dataset. The constructor looks up each entry's template row
' and adds a labelled drop-down list or text box, stacked down Panel1 of mainSC. Combo selections
' and accepted numbers go straight into the entry's row of asset_num_data or asset_chr_data in the
' import dataset, and a row is created when none matches. The OK button checks that each text box
' and combo box in the panel holds something, then closes with DialogResult.OK and allDataFilled
' set to True.
Imports belmemex.util

Public Class FrmMissingNamePlateInfo
    ''' <summary>
    ''' Written only by the OK handler, so it stays False if the form is cancelled or closed before
    ''' any successful OK.
    ''' </summary>
    Private _allDataFilled As Boolean
    ''' <summary>
    ''' The dataset that the change handlers write into; rows are found or added in its
    ''' asset_num_data and asset_chr_data tables.
    ''' </summary>
    Private _importAssetDS As DataSet
    ''' <summary>
    ''' Read-only source of template rows (asset_num_tmp, asset_chr_tmp) and of the np_value_list
    ''' choices offered in the combo boxes.
    ''' </summary>
    Private _assetTempDS As DataSet


    Public ReadOnly Property allDataFilled As Boolean
        Get
            Return _allDataFilled
        End Get
    End Property
    ''' <summary>
    ''' Each entry is matched to its template row by site, id and type code, and that row's
    ''' list_style picks the control type. Entries with no template row get no control and take no
    ''' vertical space. For example, with three entries where the second has no template, the
    ''' controls sit at y = 10 and y = 40.
    ''' </summary>
    Sub New(ByVal import_asset_dataset As DataSet, ByRef asset_template_dataset As DataSet, ByRef missing_anc_type_codes As List(Of missingNumCharEntry))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _importAssetDS = import_asset_dataset
        _assetTempDS = asset_template_dataset
        Me.CenterToScreen()

        ' Top of the next row of controls inside Panel1; each added field moves it down 30 pixels.
        Dim current_y_location As Integer = 10
        For Each num_char_entry As missingNumCharEntry In missing_anc_type_codes
            'Retrieve the data row from the asset template dataset
            Dim missing_datarows() As DataRow
            If num_char_entry.is_char_data Then
                ' The site is quoted as a string in the filter, while id and type code are put in
                ' unquoted, so they are compared as numbers.
                missing_datarows = asset_template_dataset.Tables("asset_chr_tmp").Select("ac_db_site='" & num_char_entry.anc_db_site & "' and ac_db_id=" & num_char_entry.anc_db_id & " and ac_type_code=" & num_char_entry.anc_type_code)
            Else
                missing_datarows = asset_template_dataset.Tables("asset_num_tmp").Select("an_db_site='" & num_char_entry.anc_db_site & "' and an_db_id=" & num_char_entry.anc_db_id & " and an_type_code=" & num_char_entry.anc_type_code)
            End If


            'Create a screen panel for the data
            If missing_datarows.Length > 0 Then

                ' list_style "0" or "2" gives a fixed list of choices; any other value, including
                ' an empty or null one, gives a free text box.
                Select Case (missing_datarows(0).Item("list_style").ToString())
                    Case "0", "2"
                        Me.AddFieldAsDropdownList(Me.mainSC.Panel1, current_y_location, num_char_entry, missing_datarows(0))
                    Case Else
                        Me.AddFieldAsTextField(Me.mainSC.Panel1, current_y_location, num_char_entry, missing_datarows(0))
                End Select

                ' Only advanced when a control was added, so skipped entries leave no gap.
                current_y_location += 30
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult. Any values already written into the import dataset by
    ''' the change handlers stay there.
    ''' </summary>
    Private Sub cancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only checks that the fields are non-empty; the values themselves were already stored by the
    ''' change handlers as the user edited them.
    ''' </summary>
    Private Sub okBtn_Click(sender As System.Object, e As System.EventArgs) Handles okBtn.Click


        'Check to see if all data has been filled in.
        Me._allDataFilled = True
        ' Labels are ignored. The loop stops at the first empty text box or unselected combo box,
        ' which is enough to clear the flag.
        For Each my_control As Control In Me.mainSC.Panel1.Controls
            If TypeOf (my_control) Is Windows.Forms.TextBox Then
                Dim my_tbox As TextBox = DirectCast(my_control, Windows.Forms.TextBox)
                If my_tbox.Text = "" Then
                    Me._allDataFilled = False
                    Exit For
                End If
            ElseIf TypeOf (my_control) Is Windows.Forms.ComboBox Then
                Dim my_cbox As ComboBox = DirectCast(my_control, Windows.Forms.ComboBox)
                If my_cbox.SelectedIndex = -1 Then
                    Me._allDataFilled = False
                    Exit For
                End If
            End If
        Next


        If Me._allDataFilled = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(MultiLang.Translate("Please fill in ALL fields"), MultiLang.Translate("Missing Fields"))
        End If
    End Sub

    ''' <summary>
    ''' The combo box's Tag holds the entry, and each item's Tag holds its np_value_list row. The
    ''' SelectedIndexChanged handlers read both through late binding on sender.
    ''' </summary>
    Private Sub AddFieldAsDropdownList(ByRef panel_container As Panel, ByVal y_location As Integer, ByVal num_char_entry As missingNumCharEntry, ByRef missing_datarow As DataRow)
        'Label
        Dim current_label As New Windows.Forms.Label()
        current_label.Location = New Drawing.Point(10, y_location)
        current_label.Text = num_char_entry.field_name
        current_label.Size = New Drawing.Size(185, 16)
        current_label.AutoSize = True

        'Combobox
        Dim current_combobox As New ComboBox()
        current_combobox.DropDownStyle = ComboBoxStyle.DropDownList
        ' The label has AutoSize on, so its Right edge follows the text width; the combo box
        ' starts 10 pixels past the end of the label text.
        current_combobox.Location = New Drawing.Point(current_label.Right + 10, y_location)
        current_combobox.Size = New Drawing.Size(165, 16)
        ' setupComboBox fills and returns the same ComboBox instance, so the reassignment keeps
        ' the settings made above.
        current_combobox = Me.setupComboBox(missing_datarow.Item("belmemex_np_ref_id"), current_combobox, num_char_entry.is_char_data)
        current_combobox.Tag = num_char_entry
        current_combobox.BringToFront()


        If num_char_entry.is_char_data Then
            ' Character and numeric entries write to different tables and store different columns,
            ' so each type gets its own handler.
            AddHandler current_combobox.SelectedIndexChanged, AddressOf ComboBoxChr2_SelectedIndexChanged
        Else
            AddHandler current_combobox.SelectedIndexChanged, AddressOf ComboBoxNum2_SelectedIndexChanged
        End If

        'Add controls to the panel
        panel_container.Controls.Add(current_combobox)
        panel_container.Controls.Add(current_label)
    End Sub

    ''' <summary>
    ''' Finds the import asset_num_data row for the entry, or adds one, then stores the chosen
    ''' item's np_value as a number. The row is created only on the first selection, not when the
    ''' form is built.
    ''' </summary>
    Private Sub ComboBoxNum2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        'Get the dropdown value from the selected item
        Dim num_char_entry As missingNumCharEntry = sender.tag
        ' The selected item is one of the holder objects built in setupComboBox, and its Tag is
        ' the np_value_list row behind that choice.
        Dim data_row As DataRow = sender.SelectedItem.Tag

        'Check to see if the record exists in Dataset, if not create it

        Dim assetData As DataSet = _importAssetDS
        Dim searchDataRowArray() As DataRow
        Dim searchString = "an_db_site='" & num_char_entry.anc_db_site & "' and an_db_id=" & num_char_entry.anc_db_id & " and an_type_code=" & num_char_entry.anc_type_code
        Dim returnDataRow As DataRow
        Dim Table = "asset_num_data"
        searchDataRowArray = assetData.Tables(Table).Select(searchString)

        ' Non-key columns of a new row are copied from Rows(0) when the table has a row and the
        ' value is not null.
        If searchDataRowArray.Length = 0 Then
            Dim newDataRow As DataRow = assetData.Tables(Table).NewRow()

            For Each col As DataColumn In assetData.Tables(Table).Columns
                Select Case (col.ColumnName)
                    Case "an_db_site"
                        newDataRow.Item("an_db_site") = num_char_entry.anc_db_site
                    Case "an_db_id"
                        newDataRow.Item("an_db_id") = num_char_entry.anc_db_id
                    Case "an_type_code"
                        newDataRow.Item("an_type_code") = num_char_entry.anc_type_code
                    Case "eu_db_site"
                        newDataRow.Item("eu_db_site") = num_char_entry.eu_db_site
                    Case "eu_db_id"
                        newDataRow.Item("eu_db_id") = num_char_entry.eu_db_id
                    Case "eu_type_code"
                        newDataRow.Item("eu_type_code") = num_char_entry.eu_type_code
                    Case Else
                        If assetData.Tables(Table).Rows.Count > 0 AndAlso assetData.Tables(Table).Rows(0).Item(col.ColumnName) IsNot DBNull.Value Then
                            newDataRow.Item(col.ColumnName) = assetData.Tables(Table).Rows(0).Item(col.ColumnName)
                        End If
                End Select

            Next

            ' The row joins the table only after all columns are set, so the Select above will
            ' find it on the next selection and no duplicate is added.
            assetData.Tables(Table).Rows.Add(newDataRow)
            returnDataRow = newDataRow
        Else
            returnDataRow = searchDataRowArray(0)
        End If


        'Setup the value in the dataset
        If data_row Is Nothing Then
            ' Nothing means the selected item carries no source row; the value is then stored as
            ' null instead of being left as it was.
            returnDataRow.Item("data_value") = DBNull.Value
        Else
            'Convert value to invariant culture format
            returnDataRow.Item("data_value") = MultiLang.ParseNumberToInvariantCulture(data_row.Item("np_value"))
        End If


    End Sub

    ''' <summary>
    ''' Mirrors the numeric handler against asset_chr_data and the ac_ key columns. The difference
    ''' is that it stores the choice's np_value_id, not its displayed np_value text.
    ''' </summary>
    Private Sub ComboBoxChr2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Get the dropdown value from the selected item
        Dim num_char_entry As missingNumCharEntry = sender.tag
        Dim data_row As DataRow = sender.SelectedItem.Tag

        'Check to see if the record exists in Dataset, if not create it

        Dim assetData As DataSet = _importAssetDS
        Dim searchDataRowArray() As DataRow
        Dim searchString = "ac_db_site='" & num_char_entry.anc_db_site & "' and ac_db_id=" & num_char_entry.anc_db_id & " and ac_type_code=" & num_char_entry.anc_type_code
        Dim returnDataRow As DataRow
        Dim Table = "asset_chr_data"
        searchDataRowArray = assetData.Tables(Table).Select(searchString)

        If searchDataRowArray.Length = 0 Then
            Dim newDataRow As DataRow = assetData.Tables(Table).NewRow()

            For Each col As DataColumn In assetData.Tables(Table).Columns
                Select Case (col.ColumnName)
                    Case "ac_db_site"
                        newDataRow.Item("ac_db_site") = num_char_entry.anc_db_site
                    Case "ac_db_id"
                        newDataRow.Item("ac_db_id") = num_char_entry.anc_db_id
                    Case "ac_type_code"
                        newDataRow.Item("ac_type_code") = num_char_entry.anc_type_code
                    Case "eu_db_site"
                        newDataRow.Item("eu_db_site") = num_char_entry.eu_db_site
                    Case "eu_db_id"
                        newDataRow.Item("eu_db_id") = num_char_entry.eu_db_id
                    Case "eu_type_code"
                        newDataRow.Item("eu_type_code") = num_char_entry.eu_type_code
                    Case Else
                        ' data_value is copied here too when Rows(0) has one, but the value set
                        ' below always overwrites it.
                        If assetData.Tables(Table).Rows.Count > 0 AndAlso assetData.Tables(Table).Rows(0).Item(col.ColumnName) IsNot DBNull.Value Then
                            newDataRow.Item(col.ColumnName) = assetData.Tables(Table).Rows(0).Item(col.ColumnName)
                        End If
                End Select

            Next

            assetData.Tables(Table).Rows.Add(newDataRow)
            returnDataRow = newDataRow
        Else
            returnDataRow = searchDataRowArray(0)
        End If


        'Setup the value in the dataset
        If data_row Is Nothing Then
            returnDataRow.Item("data_value") = DBNull.Value
        Else
            ' The stored value is the id of the choice in np_value_list, while the user sees the
            ' np_value text.
            returnDataRow.Item("data_value") = data_row.Item("np_value_id")
        End If
    End Sub

    ''' <summary>
    ''' Items are plain ComboBox objects used only as holders for a Text and a Tag. DisplayMember
    ''' "Text" makes the list show that Text. If np_value_list has no rows at all, the box is
    ''' returned without items or a DisplayMember.
    ''' </summary>
    Private Function setupComboBox(ByVal belmemex_np_ref_id As Integer, ByVal combo_box As Windows.Forms.ComboBox, ByVal is_char_data As Boolean) As Windows.Forms.ComboBox
        'Check to see if there are any data
        If Me._assetTempDS.Tables("np_value_list").Rows.Count < 1 Then
            Return combo_box
        End If

        combo_box.DisplayMember = "Text"
        'Add the data to the combobox
        Dim np_value_list As DataRow() = Me._assetTempDS.Tables("np_value_list").Select("belmemex_np_ref_id=" & belmemex_np_ref_id)
        For Each data_row As DataRow In np_value_list
            Dim combo_item As ComboBox = New ComboBox()
            ' Display text is np_value passed through ParseNumberToInvariantCulture for numeric
            ' lists, and np_value as is for character lists.
            If is_char_data Then
                combo_item.Text = data_row.Item("np_value").ToString()
            Else
                ' Numeric choices are shown in their invariant form, which matches what
                ' ComboBoxNum2_SelectedIndexChanged stores for them.
                combo_item.Text = MultiLang.ParseNumberToInvariantCulture(data_row.Item("np_value")).ToString()
            End If

            'Use data_row as tag to retrieve the value
            combo_item.Tag = data_row
            combo_box.Items.Add(combo_item)
        Next
        Return combo_box
    End Function

    ''' <summary>
    ''' A numeric text box's Tag is the import's asset_num_data row of the entry. Accepted numbers are
    ''' written to its data_value column.
    ''' </summary>
    Private Sub AddFieldAsTextField(ByRef container_panel As Panel, ByVal y_location As Integer, ByVal num_char_entry As missingNumCharEntry, ByRef missing_datarow As DataRow)
        'Create the label
        Dim current_label As New Windows.Forms.Label()
        Dim textBox As New Windows.Forms.TextBox()

        current_label.Location = New Drawing.Point(10, y_location)
        current_label.Text = num_char_entry.field_name
        current_label.Size = New Drawing.Size(185, 16)
        current_label.AutoSize = True

        'Create the textbox for input
        textBox.Location = New Drawing.Point(current_label.Right + 10, y_location)
        ' For a character entry the Tag stays the template row and no handlers are attached. For a
        ' numeric entry it is replaced below by the import row.
        textBox.Tag = missing_datarow
        textBox.Size = New Drawing.Size(165, 16)

        If num_char_entry.is_char_data Then
            'If its character, handle here
        Else
            'If its numeric handle here
            textBox.Tag = getImportNumDataRow(num_char_entry)
            ' Looking up the import row here means a new asset_num_data row is added as soon as
            ' the form is built, before the user types anything.
            AddHandler textBox.KeyPress, AddressOf TextBoxNumData_KeyPress
            AddHandler textBox.LostFocus, AddressOf TextBoxNumData_LostFocus
            AddHandler textBox.KeyUp, AddressOf TextBoxNumData_KeyUp
        End If

        'Add controls to the panel
        textBox.BringToFront()
        container_panel.Controls.Add(textBox)
        container_panel.Controls.Add(current_label)
    End Sub

    ''' <summary>
    ''' Finds or creates the import's asset_num_data row of the entry, as ComboBoxNum2_SelectedIndexChanged does.
    ''' </summary>
    Private Function getImportNumDataRow(ByVal num_char_entry As missingNumCharEntry) As DataRow
        Dim import_table As DataTable = _importAssetDS.Tables("asset_num_data")
        Dim searchDataRowArray() As DataRow = import_table.Select("an_db_site='" & num_char_entry.anc_db_site & "' and an_db_id=" & num_char_entry.anc_db_id & " and an_type_code=" & num_char_entry.anc_type_code)
        ' When several rows match, the first one is used, as in the combo handlers.
        If searchDataRowArray.Length > 0 Then Return searchDataRowArray(0)

        Dim newDataRow As DataRow = import_table.NewRow()
        For Each col As DataColumn In import_table.Columns
            Select Case (col.ColumnName)
                Case "an_db_site"
                    newDataRow.Item("an_db_site") = num_char_entry.anc_db_site
                Case "an_db_id"
                    newDataRow.Item("an_db_id") = num_char_entry.anc_db_id
                Case "an_type_code"
                    newDataRow.Item("an_type_code") = num_char_entry.anc_type_code
                Case "eu_db_site"
                    newDataRow.Item("eu_db_site") = num_char_entry.eu_db_site
                Case "eu_db_id"
                    newDataRow.Item("eu_db_id") = num_char_entry.eu_db_id
                Case "eu_type_code"
                    newDataRow.Item("eu_type_code") = num_char_entry.eu_type_code
                Case "data_value"
                    ' Left empty until a number is accepted in the text box.
                Case Else
                    If import_table.Rows.Count > 0 AndAlso import_table.Rows(0).Item(col.ColumnName) IsNot DBNull.Value Then
                        newDataRow.Item(col.ColumnName) = import_table.Rows(0).Item(col.ColumnName)
                    End If
            End Select
        Next
        ' The row is added to the import table at once, so a later call for the same entry finds
        ' it instead of adding another.
        import_table.Rows.Add(newDataRow)
        Return newDataRow
    End Function


    Private Sub TextBoxNumData_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub

    ''' <summary>
    ''' Validates and stores the number when the text box loses focus. Sender is the numeric text
    ''' box, and its Tag is the import row from getImportNumDataRow.
    ''' </summary>
    Private Sub TextBoxNumData_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim process_text As String = sender.Text
        Dim alternate_value As String = ""
        Dim lower_range As Integer = 0
        Dim upper_range As Integer = 99999
        Dim over_range_val As Integer = 99999

        Dim dec_places As Integer = 2

        ' The same parse is used to test and to convert, so any text it accepts passes, whatever
        ' characters it holds.
        If Me.isNumeric(sender.Text) = True Then
            Dim formated_text As Double = MultiLang.ParseNumberToInvariantCulture(process_text)
            ' The shown text is rounded to dec_places, but the unrounded double is what gets
            ' stored. For example, "123.456" shows as 123.46 and stores 123.456.
            sender.text = FormatNumber(formated_text, dec_places)

            ' The range is inclusive, 0 to 99999. For example, 99999 is accepted, and 100000 or -1
            ' brings up this message.
            If formated_text < lower_range Or formated_text > upper_range Then
                MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", lower_range, upper_range), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                If alternate_value <> "" Then
                    sender.text = FormatNumber(alternate_value, dec_places)
                End If

            End If

            ' An out-of-range value puts alternate_value back in the box and leaves the row's
            ' data_value as it was. Only in-range values reach the row.
            If formated_text < lower_range Then
                sender.text = alternate_value
            ElseIf formated_text > upper_range Then
                sender.text = alternate_value
            Else
                ' Sender.tag is the import DataRow, so this writes straight into the import
                ' dataset.
                sender.tag("data_value") = formated_text
            End If
        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = alternate_value
        End If

    End Sub

    ''' <summary>
    ''' Runs the same check and store as TextBoxNumData_LostFocus, but only when Enter is released.
    ''' Leaving the box later runs the check again on the formatted text.
    ''' </summary>
    Private Sub TextBoxNumData_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then

            Dim process_text As String = sender.Text
            Dim alternate_value As String = ""
            Dim lower_range As Integer = 0
            Dim upper_range As Integer = 99999
            Dim over_range_val As Integer = 99999

            Dim dec_places As Integer = 2

            If Me.isNumeric(sender.Text) = True Then
                Dim formated_text As Double = MultiLang.ParseNumberToInvariantCulture(process_text)
                sender.text = FormatNumber(formated_text, dec_places)

                ' Unlike the focus-loss handler, this does not re-format alternate_value after the
                ' message; the branch below sets the text either way.
                If formated_text < lower_range Or formated_text > upper_range Then
                    MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", lower_range, upper_range), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If formated_text < lower_range Then
                    sender.text = alternate_value
                ElseIf formated_text > upper_range Then
                    sender.text = alternate_value
                Else
                    sender.tag("data_value") = formated_text
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = alternate_value
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True when the parse completes without throwing and False on any exception. The
    ''' parsed value is thrown away.
    ''' </summary>
    Public Function isNumeric(ByVal incoming_value) As Boolean
        Dim output As Boolean

        Try
            Dim test_val As Double = MultiLang.ParseNumberToInvariantCulture(incoming_value)
            output = True
        Catch ex As Exception
            output = False
        End Try

        Return output
    End Function
End Class
