' Builds the WinForms controls that make up the add-asset form's static tabs, and turns template
' data rows into ordered field descriptors for those tabs. Each builder puts a 165-pixel label at
' x=30 and its input 10 pixels to the right on the given row, then attaches a NamePlateTag that
' ties the input to a DataRow column. Copy mode (_isCopy) pre-selects values taken from
' _dsCopyAsset. setTabFieldDataOrder and buildFieldStructureFromDataRow produce the
' FieldsStructure list for a group. moveFieldDriveInputControls only works after the controls
' named "20", "21" and "12" are already on the tab page.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Imports Newtonsoft.Json

Imports belmemex.eac
Imports belmemex.util


Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits Global.belmemex.util.BelmemexForm
#Region "Variables"

#End Region

#Region "GMT timeType - TMV-4497"
    'TMV-4497
    Private Sub addGMTReceivingToStaticTabs(ByRef tab_page As TabPage, ByVal control_updateable As String, ByVal is_required As String, ByVal asset_field_name As String, ByVal text_label_value As String, ByVal text_box_value As String, ByVal row_position As Integer, ByVal group_id As String, ByVal ordering_seq As String, ByVal record_name As String, ByVal data_row As DataRow)
        ' Builds a label plus date-time picker for the receiving time and keeps the picker in
        ' _dtpGMTReceiving, replacing whatever picker an earlier call stored there.
        Dim control_label As System.Windows.Forms.Label
        control_label = New System.Windows.Forms.Label

        control_label.Text = text_label_value
        control_label.Location = New System.Drawing.Point(30, row_position)
        control_label.Size = New System.Drawing.Size(165, 16)

        _dtpGMTReceiving = New clsDateTimePicker
        _dtpGMTReceiving.Size = New System.Drawing.Size(165, 16)
        ' The label spans x=30 to 195, so the picker starts at 195 + 10 = 205. The other builders
        ' in this file use the same geometry.
        _dtpGMTReceiving.Location = New System.Drawing.Point(control_label.Right + 10, row_position)
        _dtpGMTReceiving.Format = DateTimePickerFormat.Custom


        ' Uses the application's first configured date and time patterns unless local formatting
        ' is switched on. In that case it uses the current culture's short date and long time
        ' patterns, joined by a space.
        If UI.DateTimeFormat.UseLocal = False Then
            _dtpGMTReceiving.CustomFormat = UI.DateTimeFormat.DatePattern(0) + " " + UI.DateTimeFormat.TimePattern(0)
        Else
            Dim nfi As New Globalization.DateTimeFormatInfo
            _dtpGMTReceiving.CustomFormat = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern() + " " + Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern
        End If
        ' An empty stored value leaves the picker holding DBNull instead of a date. Otherwise the
        ' text is parsed with CDate under the current culture before conversion for display.
        If text_box_value = "" Then
            _dtpGMTReceiving.Value = DBNull.Value
        Else
            _dtpGMTReceiving.Value = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(text_box_value))
        End If

        ' The single "Clear" entry hands clearing to onClick_ctxMenuClear.
        Dim cm As New ContextMenu
        Dim cmni As New MenuItem("Clear")

        AddHandler cmni.Click, AddressOf onClick_ctxMenuClear
        cm.MenuItems.Clear()
        cm.MenuItems.Add(cmni)
        _dtpGMTReceiving.ContextMenu = cm

        ' The tag binds the picker to data_row(record_name). required and updateable are fixed
        ' here and do not depend on is_required or control_updateable.
        _dtpGMTReceiving.Tag = New NamePlateTag
        _dtpGMTReceiving.Tag.row = data_row
        _dtpGMTReceiving.Tag.field = record_name
        _dtpGMTReceiving.Tag.required = False
        _dtpGMTReceiving.Tag.updateable = True

        _dtpGMTReceiving.TabStop = True

        ' The handler is attached only after Value is assigned, so setting the initial value does
        ' not raise DateTimePicker_ValueChanged.
        AddHandler _dtpGMTReceiving.ValueChanged, AddressOf DateTimePicker_ValueChanged

        tab_page.Controls.Add(control_label)
        tab_page.Controls.Add(_dtpGMTReceiving)


    End Sub

#End Region

#Region "add to static tabs"
    Private Sub addCopyToStaticTabs(ByRef tab_page As TabPage, ByVal text_label_value As String, ByVal text_box_value As String, ByVal row_position As Integer, ByVal group_id As String, ByVal ordering_seq As String, ByVal field_name As String)

        ' Adds a display-only label and text box for a value copied from another asset.
        Dim control_label As System.Windows.Forms.Label
        control_label = New System.Windows.Forms.Label
        Dim control_textBox = New System.Windows.Forms.TextBox

        control_label.Text = text_label_value
        control_label.Location = New System.Drawing.Point(30, row_position)
        control_label.Size = New System.Drawing.Size(165, 16)


        control_textBox.Location = New System.Drawing.Point(control_label.Right + 10, row_position)
        control_textBox.Text = text_box_value
        control_textBox.Size = New System.Drawing.Size(165, 16)
        'TMV-4859 Add tooltip for location field to display full location path.
        If field_name = "asset_org_site" Then
            Dim locationToolTip As New System.Windows.Forms.ToolTip()
            locationToolTip.SetToolTip(control_textBox, General.GetDisplayPathIncludingSegment(Me.PdO, Me._segmentSite, Me._segmentUUID, ""))
            ' 32767 ms is the largest delay ToolTip accepts, so the long path stays up as long as
            ' possible.
            locationToolTip.AutoPopDelay = 32767
        End If
        ' The tag has no row, an empty field name and updateable False, so this box is never bound
        ' back to a data row.
        control_textBox.Tag = New NamePlateTag
        control_textBox.Tag.row() = Nothing
        control_textBox.Tag.field = ""
        control_textBox.Tag.required = False
        control_textBox.Tag.updateable = False

        control_textBox.ReadOnly = True
        control_textBox.TabStop = False

        tab_page.Controls.Add(control_label)
        tab_page.Controls.Add(control_textBox)

    End Sub
    'TMV-339
    Private Sub addManuControlsToStaticTabs(ByRef tab_page As TabPage, ByVal asset_field_name As String, ByVal text_label_value As String, ByVal row_position As Integer, ByVal group_id As String, ByVal ordering_seq As String, ByVal record_name As String, ByVal data_row As DataRow)
        ' Builds a drop-down list of manufacturers from _dsAssetTemplate and binds the selection
        ' to data_row(record_name). The manufacturer table must have at least one row, because
        ' index 0 is selected unconditionally.
        Dim control_label As System.Windows.Forms.Label
        control_label = New System.Windows.Forms.Label

        control_label.Text = text_label_value
        control_label.Location = New System.Drawing.Point(30, row_position)
        control_label.Size = New System.Drawing.Size(165, 16)

        Dim manuComboBox = New System.Windows.Forms.ComboBox
        manuComboBox.Location = New System.Drawing.Point(control_label.Right + 10, row_position)
        manuComboBox.DisplayMember = "Text"
        manuComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim i = 0
        Dim selectInt = 0
        Dim selectedRow As DataRow = Nothing

        If _isCopy Then
            selectedRow = _dsCopyAsset.Tables("asset").Rows(0)
        End If

        ' Each item is a ComboBox used only as a holder: its Text is shown through DisplayMember
        ' "Text", and its Tag carries the manufacturer DataRow.
        For Each dataRow As DataRow In _dsAssetTemplate.Tables("manufacturer").Rows

            Dim comboBox As New System.Windows.Forms.ComboBox
            comboBox.Tag = dataRow
            comboBox.Text = dataRow("manuf_trade_name")
            manuComboBox.Items.Add(comboBox)

            If _isCopy Then
                ' In copy mode, the item whose asset_field_name value equals the copied asset's
                ' value becomes the target index. Null values on either side never match, and if
                ' several rows match, the last one wins.
                If Not IsDBNull(dataRow(asset_field_name)) AndAlso Not IsDBNull(selectedRow(asset_field_name)) AndAlso dataRow(asset_field_name) = selectedRow(asset_field_name) Then
                    selectInt = i
                End If
            End If

            i = i + 1
        Next
        ' Index 0 is selected before the handler is attached, so the next line can seed
        ' data_row(record_name) from the first manufacturer without raising
        ' ManuComboBox_SelectedIndexChanged.
        manuComboBox.SelectedIndex = 0
        manuComboBox.Tag = New NamePlateTag
        data_row(record_name) = manuComboBox.SelectedItem.Tag(record_name)
        manuComboBox.Tag.row = data_row
        manuComboBox.Tag.field = record_name
        manuComboBox.Tag.required = False
        manuComboBox.Tag.updateable = True
        manuComboBox.Size = New System.Drawing.Size(165, 16)
        tab_page.Controls.Add(control_label)

        AddHandler manuComboBox.SelectedIndexChanged, AddressOf ManuComboBox_SelectedIndexChanged
        ' Now that the handler is attached, this assignment raises it whenever the index actually
        ' changes. For example, with selectInt = 2 the handler fires and can update the row;
        ' re-selecting 0 does not fire.
        If _isCopy Then
            manuComboBox.SelectedIndex = selectInt
        Else
            manuComboBox.SelectedIndex = 0
        End If

        tab_page.Controls.Add(manuComboBox)

    End Sub
    'TMV-1427
    Private Sub addDropDownListControlsToStaticTabs(ByRef tab_page As TabPage, ByVal text_label_value As String, ByVal row_position As Integer, ByVal record_name As String, ByVal data_row As DataRow, ByVal drop_down_list_values() As DataRow, ByVal drop_down_list_column_name As String, ByVal copy_table_name As String, ByVal copy_column_name As String)
        ' Same pattern as the manufacturer list, but the items come from the caller's
        ' drop_down_list_values, and copy mode matches against copy_table_name/copy_column_name in
        ' _dsCopyAsset.
        Dim control_label As System.Windows.Forms.Label
        control_label = New System.Windows.Forms.Label

        control_label.Text = text_label_value
        control_label.Location = New System.Drawing.Point(30, row_position)
        control_label.Size = New System.Drawing.Size(165, 16)

        Dim drop_down_comboBox = New System.Windows.Forms.ComboBox
        drop_down_comboBox.Location = New System.Drawing.Point(control_label.Right + 10, row_position)
        drop_down_comboBox.DisplayMember = "Text"
        drop_down_comboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim i = 0
        Dim selectInt = 0
        Dim selectedRow As DataRow = Nothing

        If _isCopy Then
            selectedRow = _dsCopyAsset.Tables(copy_table_name).Rows(0)
        End If

        For Each dataRow As DataRow In drop_down_list_values

            Dim comboBox As New System.Windows.Forms.ComboBox
            comboBox.Tag = dataRow
            comboBox.Text = dataRow(drop_down_list_column_name)
            drop_down_comboBox.Items.Add(comboBox)

            If _isCopy Then
                ' Here the displayed column is compared directly with the copied column, with no
                ' null checks. The last matching row sets selectInt.
                If dataRow(drop_down_list_column_name) = selectedRow(copy_column_name) Then
                    selectInt = i
                End If
            End If

            i = i + 1
        Next
        drop_down_comboBox.SelectedIndex = 0
        drop_down_comboBox.Tag = New NamePlateTag
        ' Seeds the bound row from the record_name column of the first list row, so that column
        ' must exist in drop_down_list_values.
        data_row(record_name) = drop_down_comboBox.SelectedItem.Tag(record_name)
        drop_down_comboBox.Tag.row = data_row
        drop_down_comboBox.Tag.field = record_name
        drop_down_comboBox.Tag.required = False
        drop_down_comboBox.Tag.updateable = True
        drop_down_comboBox.Size = New System.Drawing.Size(165, 16)
        tab_page.Controls.Add(control_label)

        ' Reuses the manufacturer handler for every generic drop-down list.
        AddHandler drop_down_comboBox.SelectedIndexChanged, AddressOf ManuComboBox_SelectedIndexChanged
        If _isCopy Then
            drop_down_comboBox.SelectedIndex = selectInt
        Else
            drop_down_comboBox.SelectedIndex = 0
        End If

        tab_page.Controls.Add(drop_down_comboBox)

    End Sub
    'TMV-2547
    Private Sub moveFieldDriveInputControls(ByVal group_id As String, ByRef tab_page As TabPage)
        'add Field Regulator checkbox and move the controls for drive model type field
        If group_id = "9" And (_belmemexAssetTypeID = 4 Or _belmemexAssetTypeID = 2) Then
            _fieldRegulatorConrols = New List(Of Control)
            Dim runningTabPosition As Integer = 0
            ' Moves the labels, inputs and engineering-unit labels of fields 20, 21 and 12 down by
            ' 75 pixels. The checkbox is placed 10 pixels below the original top of "20_label".
            ' For example, a label at Top 120 gives a checkbox at 130 and moves the label to 195.
            For Each control As Control In tab_page.Controls
                If Not control.Name Is Nothing Then
                    If control.Name = "20_label" Then runningTabPosition = control.Top + 10
                    If control.Name = "20_label" Or
                        control.Name = "20" Or
                        control.Name = "20_eu_label" Or
                        control.Name = "21_label" Or
                        control.Name = "21" Or
                        control.Name = "21_eu_label" Or
                        control.Name = "12_label" Or
                        control.Name = "12" Or
                        control.Name = "12_eu_label" Then
                        ' Only the two input controls "20" and "21" are collected. Their labels
                        ' and field 12 are moved but never enabled or disabled by the checkbox.
                        If Not control.Name.Contains("_label") And (control.Name = "20" Or control.Name = "21") Then _fieldRegulatorConrols.Add(control)

                        control.Location = New System.Drawing.Point(control.Left, control.Top + 75)
                    End If
                End If
            Next
            AddBorderControlsToTab(tab_page, runningTabPosition, True)

            _fieldRegulatorCB = New CheckBox
            _fieldRegulatorCB.Text = MultiLang.Translate("Has Separate Field Regulator")
            _fieldRegulatorCB.Location = New System.Drawing.Point(30, runningTabPosition)
            _fieldRegulatorCB.Size = New System.Drawing.Size(180, 16)
            ' The checkbox gets a NamePlateTag with required False and no bound row.
            _fieldRegulatorCB.Tag = New NamePlateTag()
            _fieldRegulatorCB.Tag.required = False
            AddHandler _fieldRegulatorCB.CheckedChanged, AddressOf fieldRegulatorCB_CheckedChanged

            ' The checkbox starts unchecked, so this first call disables fields 20 and 21, clears
            ' their text and paints them white before the user sees them.
            updateFieldRegulatorRequiredControls()
            tab_page.Controls.Add(_fieldRegulatorCB)
        End If
    End Sub
    Private Sub fieldRegulatorCB_CheckedChanged(sender As System.Object, e As System.EventArgs)
        updateFieldRegulatorRequiredControls()
    End Sub
    Private Sub updateFieldRegulatorRequiredControls()
        ' Checking the box makes each collected control required and enabled, and marks it salmon.
        ' Unchecking disables it and clears its text. An exception from one control is discarded,
        ' and the loop continues with the next.
        For Each control In _fieldRegulatorConrols
            Try
                control.Tag.required = _fieldRegulatorCB.Checked
                control.Enabled = _fieldRegulatorCB.Checked
                If _fieldRegulatorCB.Checked Then
                    control.BackColor = Color.Salmon
                Else
                    control.BackColor = Color.White
                    control.Text = ""
                End If

            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub addControlsToDriveDependentComboBox(ByVal is_drive_dependent As Boolean,
                                                    ByVal state_of_cb_that_enables_control As Integer,
                                                    ByRef control_object As Object,
                                                    ByVal is_drive_optional_on_asset As Boolean)

        ' Sorts drive-dependent controls into two lists. State 0 goes to _cbEnabledOnUnCheckList;
        ' any other state goes to _cbEnabledOnCheckList. Controls that are not drive-dependent are
        ' left out of both.
        If is_drive_dependent = True Then

            If state_of_cb_that_enables_control = 0 Then
                Me._cbEnabledOnUnCheckList.Add(control_object)
            Else
                Me._cbEnabledOnCheckList.Add(control_object)
                ' Controls enabled by a checked state start disabled when the drive is optional on
                ' the asset.
                If is_drive_optional_on_asset Then control_object.enabled = False

            End If
        End If
    End Sub
    Private Function setupComboBox(ByVal belmemex_np_ref_id As Integer,
                                       ByVal combo_box As ComboBox,
                                       ByVal combo_type As String,
                                       ByVal is_required As Boolean,
                                       ByVal display_value As String,
                                       ByVal data_type As String) As ComboBox

        Dim list_count As Integer
        ' list_count is passed ByRef and is filled by the call, but the result here only uses the
        ' dataset.
        Dim BelmeMex_reference_data_set As DataSet = PdO.getBelmeMexReferenceDataList(belmemex_np_ref_id, False, list_count)

        ' A missing dataset or an empty np_value_list returns the combo box untouched, with no
        ' items and no DisplayMember.
        If BelmeMex_reference_data_set Is Nothing Then Return combo_box

        If BelmeMex_reference_data_set.Tables("np_value_list").Rows.Count < 1 Then Return combo_box

        combo_box.DisplayMember = "Text"

        Dim i As Integer = 0
        Dim select_int As Integer = 0

        ' Optional fields get a leading blank item whose Tag is Nothing, so the user can choose
        ' "no value". Required fields start directly with the reference values.
        If Not is_required Then
            Dim combo_box_temp1 = New System.Windows.Forms.ComboBox
            combo_box_temp1.Text = ""
            combo_box_temp1.Tag = Nothing
            combo_box.Items.Add(combo_box_temp1)
        End If

        ' Each item is a holder ComboBox whose Text is the np_value and whose Tag is the reference
        ' DataRow.
        For Each dataRow As DataRow In BelmeMex_reference_data_set.Tables("np_value_list").Rows
            Dim combo_box_temp = New System.Windows.Forms.ComboBox
            combo_box_temp.Text = dataRow.Item("np_value")
            combo_box_temp.Tag = dataRow
            combo_box.Items.Add(combo_box_temp)

            If _isCopy = True Then

                ' For "chr" fields even an empty display_value is compared, so it can select a
                ' blank np_value. For other types an empty value never selects anything. When
                ' several values match, the last one stays selected.
                If data_type = "chr" Then
                    If display_value = dataRow.Item("np_value") Then
                        combo_box.SelectedItem = combo_box_temp
                    End If
                Else
                    If display_value <> "" Then
                        If display_value = dataRow.Item("np_value") Then
                            combo_box.SelectedItem = combo_box_temp
                        End If
                    End If
                End If
            End If

            i = i + 1
        Next

        If _isCopy = True Then
            ' For combo_type "combo", the copied text is written into the box after the loop, so
            ' it shows even when no list item matched.
            If combo_type = "combo" Then
                combo_box.Text = display_value
            End If
        End If

        Return combo_box

    End Function

    Private Function setTabFieldDataOrder(ByVal group_id As Integer, ByVal asset_dataset As DataSet) As List(Of FieldsStructure)


        ' Numeric fields are added first with field_type 0, then character fields with field_type
        ' 1. record_number restarts at 1 for each kind, so recordNum is unique only within one
        ' data type.
        Dim list_of_fields As New List(Of FieldsStructure)

        ' group_id is embedded as a quoted string, so group 9 produces the filter "group_id='9'".
        Dim dataRows_by_group = asset_dataset.Tables("asset_num_tmp").Select("group_id='" & group_id & "'")
        Dim record_number = 1

        For Each dataRow As DataRow In dataRows_by_group

            list_of_fields.Add(buildFieldStructureFromDataRow(record_number, dataRow, 0))
            record_number = record_number + 1

        Next

        record_number = 1
        dataRows_by_group = asset_dataset.Tables("asset_chr_tmp").Select("group_id='" & group_id & "'")


        For Each dataRow As DataRow In dataRows_by_group

            list_of_fields.Add(buildFieldStructureFromDataRow(record_number, dataRow, 1))
            record_number = record_number + 1

        Next

        ' Sorts by ordering_seq. List.Sort is not stable, so fields that share a sequence value
        ' (including nulls turned into 0) can come out in any relative order.
        list_of_fields.Sort(Function(elementA, elementB) elementA.ordering_seq.CompareTo(elementB.ordering_seq))

        Return list_of_fields

    End Function

    Private Function buildFieldStructureFromDataRow(ByVal record_number As Integer, ByRef temp_datarow As DataRow, ByVal field_type As Integer) As FieldsStructure

        Dim temp_field As New FieldsStructure
        Dim where_clause As String = ""
        Dim belmemex_table_name As String = ""

        If field_type = 0 Then
            ' The where clause keys the asset's stored value by site, id and type code, using the
            ' "an_" columns for numeric rows and the "ac_" columns for character rows. The same
            ' clause is used later to look up the copy source.
            where_clause = "an_db_site = '" & temp_datarow("an_db_site") & "' and an_db_id = '" & temp_datarow("an_db_id") & "' and an_type_code = '" & temp_datarow("an_type_code") & "'"
            temp_field.dataBaseDataType = "num"
            temp_field.ancTypeCode = temp_datarow("an_type_code")
            belmemex_table_name = "as_num_data"
        Else
            where_clause = "ac_db_site = '" & temp_datarow("ac_db_site") & "' and ac_db_id = '" & temp_datarow("ac_db_id") & "' and ac_type_code = '" & temp_datarow("ac_type_code") & "'"
            temp_field.dataBaseDataType = "chr"
            temp_field.ancTypeCode = temp_datarow("ac_type_code")
            belmemex_table_name = "as_chr_data"
        End If
        temp_field.group_id = temp_datarow("group_id")
        temp_field.upDateAble = True
        temp_field.isRequired = temp_datarow("required")
        temp_field.recordNum = record_number
        temp_field.isDriveDependent = False

        ' A field counts as drive-dependent only when is_drive_enabled renders as "1". Every other
        ' value, including null, leaves it False.
        If temp_datarow("is_drive_enabled").ToString = "1" Then
            temp_field.isDriveDependent = True
        End If

        temp_field.driveEnabledState = temp_datarow("enabled_state")

        ' Null columns fall back to defaults: list_style "99", ordering_seq 0, and empty strings
        ' for the name, value, reference id and unit.
        If temp_datarow("list_style") Is DBNull.Value Then
            temp_field.list_style = "99"
        Else
            temp_field.list_style = temp_datarow("list_style")
        End If

        If temp_datarow("ordering_seq") Is DBNull.Value Then
            temp_field.ordering_seq = 0
        Else
            temp_field.ordering_seq = temp_datarow("ordering_seq")
        End If


        If temp_datarow("belmemex_point_name") Is DBNull.Value Then
            temp_field.name = ""
        Else
            temp_field.name = temp_datarow("belmemex_point_name")
        End If

        ' In copy mode the copied asset's data_value is written into the template row itself, so
        ' the tab's bound row starts with the copied value. A matching row must exist in
        ' _dsCopyAsset, because only the first match is read.
        If Me._isCopy Then
            Dim copy_datarow = _dsCopyAsset.Tables(belmemex_table_name).Select(where_clause)
            temp_datarow("data_value") = copy_datarow(0)("data_value")
        End If

        If temp_datarow("data_value") Is DBNull.Value Then
            temp_field.data_value = ""
        Else
            temp_field.data_value = temp_datarow("data_value")
        End If

        If temp_datarow("belmemex_np_ref_id") Is DBNull.Value Then
            temp_field.belmemex_np_ref_id = ""
        Else
            temp_field.belmemex_np_ref_id = temp_datarow("belmemex_np_ref_id")
        End If

        If temp_datarow("belmemex_eu_name_abbr") Is DBNull.Value Then
            temp_field.euType = ""
        Else
            temp_field.euType = temp_datarow("belmemex_eu_name_abbr")
        End If

        ' display_value comes only from the copied asset. New assets always start with an empty
        ' display value.
        If Me._isCopy Then
            Dim copy_datarow = _dsCopyAsset.Tables(belmemex_table_name).Select(where_clause)
            If copy_datarow(0)("display_value") Is DBNull.Value Then
                temp_field.display_value = ""
            Else
                temp_field.display_value = copy_datarow(0)("display_value")
            End If
        Else
            temp_field.display_value = ""
        End If


        If temp_datarow("list_style") Is DBNull.Value Then
            temp_field.list_style = "99"
        Else
            temp_field.list_style = temp_datarow("list_style")
        End If

        ' The descriptor keeps a reference to the template row, so later edits made through it
        ' change that same row.
        temp_field.row = temp_datarow

        Return temp_field

    End Function

#End Region


End Class
End Namespace
