' Builds the drive nameplate edit layout, where each AddDrive…ToTab method lays out one group of
' fields as rows on a TabPage. Each control takes its initial value from the drive DataTable and
' is bound to that table's first DataRow through a NamePlateTag that holds the row and the column
' name. Rows are placed through a ByRef integer that the group methods advance by 30 after each
' control row, because the single-field helpers take the position by value and never move it. Text
' boxes get either numeric or free-text key handlers. Drop-downs write the chosen item's code
' straight into the row, and is_updateable decides between editable controls (salmon when
' required) and locked ones.
Imports System.ComponentModel
Imports AssetManager.BelmemexStructureTools
Imports belmemex.Constants
Imports belmemex.StructureTools
Imports belmemex.Tools
Imports belmemex.util
Imports BelmemexTypes

Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits TabControl

#Region "Drive Edit Tabs"

#Region "Drive Name Plate Tab Pages"
    ''' <summary>
    ''' Adds four free-text identity rows, all optional and all with is_numeric False, so they get
    ''' the TextBoxAsset handlers. Every row is tagged with drive_datatable.Rows(0), so the table
    ''' must hold at least one row or Rows(0) throws.
    ''' </summary>
    Private Sub AddDriveManufactureToTab(tab_to_add_controls_to As TabPage,
                                         ByRef return_next_control_row_position As Integer,
                                         drive_datatable As DataTable,
                                         is_updateable As Boolean)
        'manufacturer, model, serial, asset_identification
        AddTextBoxControlsToTab(MultiLang.Translate("Manufacturer"), getDataRowValue(drive_datatable, "manufacturer"), "", "manufacturer", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        ' AddTextBoxControlsToTab gets the position by value, so the caller has to step it itself;
        ' the four rows here move the position on by 120 in total.
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Model"), getDataRowValue(drive_datatable, "model"), "", "model", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Serial"), getDataRowValue(drive_datatable, "serial"), "", "serial", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Drive Asset ID"), getDataRowValue(drive_datatable, "asset_identification"), "", "asset_identification", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Output voltage, current and horsepower are required numeric fields. The V/F mode drop-down
    ''' and the frequency range are optional.
    ''' </summary>
    Private Sub AddDriveStatorToTab(tab_to_add_controls_to As TabPage,
                                    ByRef return_next_control_row_position As Integer,
                                    drive_datatable As DataTable,
                                    is_updateable As Boolean)
        'stator_voltage, stator_current, stator_horse_power, vf_mode, stator_min_frequency, stator_max_frequency
        AddTextBoxControlsToTab(MultiLang.Translate("Output Voltage"), getDataRowValue(drive_datatable, "stator_voltage"), "V", "stator_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Output Current"), getDataRowValue(drive_datatable, "stator_current"), "A", "stator_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), getDataRowValue(drive_datatable, "stator_horse_power"), "HP", "stator_horse_power", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        ' Display names and stored codes are parallel lists matched by index, so "Variable Torque"
        ' is shown for the code "2" and writes "2" back; both lists must keep the same length and
        ' order.
        Dim vfMode As New List(Of String) From {"Constant Torque", "Variable Torque", "Constant HP"}
        Dim vfModeValues As New List(Of String) From {"1", "2", "3"}
        AddDropDownControlsToTab(MultiLang.Translate("V/F Mode"), getDataRowValue(drive_datatable, "vf_mode"), "vf_mode", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, vfMode, vfModeValues)
        return_next_control_row_position += 30
        AddTextBoxRangeControlsToTab(MultiLang.Translate("Output Frequency Range"), "Hz",
                                     "stator_min_frequency", getDataRowValue(drive_datatable, "stator_min_frequency"),
                                     "stator_max_frequency", getDataRowValue(drive_datatable, "stator_max_frequency"),
                                     drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)
        ' The range helper already added 30 through its ByRef parameter, so this second step gives
        ' the range row 60 in total. That leaves room for the Min/Max captions it places 30 below
        ' its boxes.
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Armature voltage and current are required. Kilowatts and horsepower are optional, and all
    ''' four use the numeric handlers (kilowatts passes True explicitly, which is also the default).
    ''' </summary>
    Private Sub AddDriveArmatureToTab(tab_to_add_controls_to As TabPage,
                                      ByRef return_next_control_row_position As Integer,
                                      drive_datatable As DataTable,
                                      is_updateable As Boolean)
        'armature_voltage, armature_current, armature_kilowatts, armature_horse_power
        AddTextBoxControlsToTab(MultiLang.Translate("Armature Voltage"), getDataRowValue(drive_datatable, "armature_voltage"), "VDC", "armature_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Armature Current"), getDataRowValue(drive_datatable, "armature_current"), "ADC", "armature_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("kilowatts"), getDataRowValue(drive_datatable, "armature_kilowatts"), "KW", "armature_kilowatts", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, True)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), getDataRowValue(drive_datatable, "armature_horse_power"), "HP", "armature_horse_power", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Both field values are required numeric entries in VDC/ADC.
    ''' </summary>
    Private Sub AddDriveFieldToTab(tab_to_add_controls_to As TabPage,
                                   ByRef return_next_control_row_position As Integer,
                                   drive_datatable As DataTable,
                                   is_updateable As Boolean)
        'field_voltage, field_current
        AddTextBoxControlsToTab(MultiLang.Translate("Field Voltage"), getDataRowValue(drive_datatable, "field_voltage"), "VDC", "field_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Field Current"), getDataRowValue(drive_datatable, "field_current"), "ADC", "field_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Regulator voltage and current are optional numeric entries. The regulator type is an
    ''' optional drop-down storing codes "1" to "3".
    ''' </summary>
    Private Sub AddDriveFieldRegulatorInputToTab(tab_to_add_controls_to As TabPage,
                                                 ByRef return_next_control_row_position As Integer,
                                                 drive_datatable As DataTable,
                                                 is_updateable As Boolean)
        'field_reg_voltage, field_reg_current, field_reg_type
        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Voltage"), getDataRowValue(drive_datatable, "field_reg_voltage"), "V", "field_reg_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Current"), getDataRowValue(drive_datatable, "field_reg_current"), "A", "field_reg_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)
        return_next_control_row_position += 30
        Dim frType As New List(Of String) From {"Full Wave", "Half Wave", "PWM"}
        Dim frTypeValues As New List(Of String) From {"1", "2", "3"}
        AddDropDownControlsToTab(MultiLang.Translate("Field Regulator Type"), getDataRowValue(drive_datatable, "field_reg_type"), "field_reg_type", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, frType, frTypeValues)
        return_next_control_row_position += 30
    End Sub

#Region "Textbox Range"

    ''' <summary>
    ''' Lays out one row as label, min box, dash, max box and units, with "Min"/"Max" captions one
    ''' row lower. Unlike the single-field helper, it takes row_position ByRef and advances it
    ''' itself.
    ''' </summary>
    Private Sub AddTextBoxRangeControlsToTab(
        label_text As String,
        units_text As String,
        field_name_min As String,
        min_data_val As String,
        field_name_max As String,
        max_data_val As String,
        tag_datarow As DataRow,
        current_tab_page As TabPage,
        ByRef row_position As Integer,
        is_required As Boolean,
        is_updateable As Boolean)

        Dim displayLabel As New Label() With {.Text = label_text}
        displayLabel.Location = New Point(10, row_position)
        displayLabel.Size = New Size(150, 16)

        ' Worked x positions: the label spans 10–160, the min box 170–220, the dash 230–260 and
        ' the max box 270–320. The units label then lands at 330, the same column the single-field
        ' rows use (170 + 150 + 10).
        Dim sizeWH As Size = New Size(50, 16)
        ' The boxes are assigned to class fields rather than locals, so each call replaces the
        ' references held from any earlier call, and the handlers below are attached only to the
        ' new boxes.
        _driveMinFreqTB = New TextBox()
        _driveMinFreqTB.Location = New Point(displayLabel.Right + 10, row_position)
        _driveMinFreqTB.Text = min_data_val
        _driveMinFreqTB.Size = sizeWH
        _driveMinFreqTB.Name = "driveMinFreqTB"
        ' Tag is typed Object, so setting row, field and required on it is late-bound and needs
        ' Option Strict Off.
        _driveMinFreqTB.Tag = New NamePlateTag
        _driveMinFreqTB.Tag.row = tag_datarow
        _driveMinFreqTB.Tag.field = field_name_min
        _driveMinFreqTB.Tag.required = is_required

        ' Editable required boxes are tinted salmon. Non-editable boxes become read-only whether
        ' or not they are required, so the tint never appears on a read-only box.
        If is_updateable Then
            If is_required Then
                _driveMinFreqTB.BackColor = System.Drawing.Color.Salmon
            End If
        Else
            _driveMinFreqTB.ReadOnly = True
        End If

        Dim minLabel As New Label() With {.Text = "Min"}
        ' Each caption sits 30 below its box with the same width of 50 and centred text, so it
        ' lines up directly under the box.
        minLabel.Location = New Point(displayLabel.Right + 10, row_position + 30)
        minLabel.Size = sizeWH
        minLabel.TextAlign = ContentAlignment.MiddleCenter
        Dim dash As New Label() With {.Text = "-"}
        dash.Location = New Point(_driveMinFreqTB.Right + 10, row_position)
        dash.Size = New Size(30, 16)
        dash.TextAlign = ContentAlignment.MiddleCenter

        _driveMaxFreqTB = New TextBox()
        _driveMaxFreqTB.Location = New Point(dash.Right + 10, row_position)
        _driveMaxFreqTB.Text = max_data_val
        _driveMaxFreqTB.Size = sizeWH
        _driveMaxFreqTB.Name = "driveMaxFreqTB"
        _driveMaxFreqTB.Tag = New NamePlateTag
        _driveMaxFreqTB.Tag.row = tag_datarow
        _driveMaxFreqTB.Tag.field = field_name_max
        _driveMaxFreqTB.Tag.required = is_required

        If is_updateable Then
            If is_required Then
                _driveMaxFreqTB.BackColor = System.Drawing.Color.Salmon
            End If
        Else
            _driveMaxFreqTB.ReadOnly = True
        End If

        Dim maxLabel As New Label() With {.Text = "Max"}
        maxLabel.Location = New Point(dash.Right + 10, row_position + 30)
        maxLabel.Size = sizeWH
        maxLabel.TextAlign = ContentAlignment.MiddleCenter
        Dim unitsLabel As New Label() With {.Text = units_text}
        unitsLabel.Location = New Point(_driveMaxFreqTB.Right + 10, row_position)
        unitsLabel.Size = New Size(40, 16)

        ' Both boxes share the same three range handlers; the sender's Name and its Tag.field, set
        ' above, are what distinguish the min box from the max box.
        AddHandler _driveMinFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMinFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMinFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus
        AddHandler _driveMaxFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMaxFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMaxFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        current_tab_page.Controls.Add(displayLabel)
        current_tab_page.Controls.Add(_driveMinFreqTB)
        current_tab_page.Controls.Add(dash)
        current_tab_page.Controls.Add(_driveMaxFreqTB)
        current_tab_page.Controls.Add(unitsLabel)
        current_tab_page.Controls.Add(minLabel)
        current_tab_page.Controls.Add(maxLabel)

        ' This is only the first of the range's two rows; the caller adds the second 30.
        row_position += 30

    End Sub

#End Region

    ''' <summary>
    ''' Adds one label, text box and units row at row_position, which is passed by value and left
    ''' for the caller to advance. Because is_numeric defaults to True, text fields must pass False
    ''' explicitly, as the manufacturer rows do.
    ''' </summary>
    Private Sub AddTextBoxControlsToTab(
        label_text As String,
        data_val As String,
        units_text As String,
        field_name As String,
        tag_datarow As DataRow,
        current_tab_page As TabPage,
        row_position As Integer,
        is_required As Boolean,
        is_updateable As Boolean,
        Optional is_numeric As Boolean = True)
        Dim displayLabel As New Label() With {.Text = label_text} 'displayed label
        displayLabel.Location = New Point(10, row_position)
        displayLabel.Size = New Size(150, 16)

        ' At width 150 the box's right edge is 320, which puts the units label at 330.
        Dim dataEditBox As New TextBox() 'editable data box
        dataEditBox.Location = New Point(displayLabel.Right + 10, row_position)
        dataEditBox.Text = data_val
        dataEditBox.Size = New Size(150, 16)
        dataEditBox.Tag = New NamePlateTag()
        dataEditBox.Tag.row = tag_datarow 'add datarow
        dataEditBox.Tag.field = field_name 'add field_name that will/should be used to update datarow (as the column name)
        dataEditBox.Tag.required = is_required 'flag to require "data" in field_name
        ' Both required and drive_required take the same is_required value here.
        dataEditBox.Tag.drive_required = is_required

        ' Same rule as the range boxes: salmon only when the box is both editable and required,
        ' otherwise read-only when not updateable.
        If is_updateable Then
            If is_required Then
                dataEditBox.BackColor = System.Drawing.Color.Salmon
            End If
        Else
            dataEditBox.ReadOnly = True
        End If

        Dim unitsLabel As New Label() With {.Text = units_text} 'displayed label
        unitsLabel.Location = New Point(dataEditBox.Right + 10, row_position)
        unitsLabel.Size = New Size(40, 16)

        current_tab_page.Controls.Add(displayLabel)

        ' The flag picks between two sets of handlers for the same three events:
        ' StaticTextBoxNumData for numbers and TextBoxAsset for free text.
        If is_numeric Then
            AddHandler dataEditBox.KeyPress, AddressOf StaticTextBoxNumData_KeyPress
            AddHandler dataEditBox.LostFocus, AddressOf StaticTextBoxNumData_LostFocus
            AddHandler dataEditBox.KeyUp, AddressOf StaticTextBoxNumData_KeyUp
        Else
            AddHandler dataEditBox.KeyUp, AddressOf TextBoxAsset_KeyUp
            AddHandler dataEditBox.LostFocus, AddressOf TextBoxAsset_LostFocus
            AddHandler dataEditBox.KeyPress, AddressOf TextBoxAsset_KeyPress
        End If
        current_tab_page.Controls.Add(dataEditBox)
        current_tab_page.Controls.Add(unitsLabel)
    End Sub

#Region "Drive Dropdown Boxes"
    ''' <summary>
    ''' Builds a labelled ComboBox whose items pair display names with stored codes, preselects the
    ''' item whose code equals selected_value, and returns the box. DropDownList style limits the
    ''' user to the listed items.
    ''' </summary>
    Private Function AddDropDownControlsToTab(label_text As String,
                                              selected_value As String,
                                              field_name As String,
                                              tag_datarow As DataRow,
                                              current_tab_page As TabPage,
                                              row_position As Integer,
                                              is_required As Boolean,
                                              is_updateable As Boolean,
                                              drop_down_list_names As List(Of String),
                                              drop_down_list_values As List(Of String)) As ComboBox
        Dim displayLabel As New Label() With {.Text = label_text} 'displayed label
        displayLabel.Location = New Point(10, row_position)
        displayLabel.Size = New Size(150, 16)

        Dim dataEditBox As New ComboBox() 'editable data box
        dataEditBox.Location = New Point(displayLabel.Right + 10, row_position)
        dataEditBox.Size = New Size(150, 16)
        dataEditBox.DropDownStyle = ComboBoxStyle.DropDownList
        dataEditBox.Tag = New NamePlateTag()
        dataEditBox.Tag.row = tag_datarow 'add datarow
        dataEditBox.Tag.field = field_name 'add field_name that will/should be used to update datarow (as the column name)
        dataEditBox.Tag.required = is_required 'flag to require "data" in field_name
        dataEditBox.Tag.drive_required = is_required

        ' Stays at -1 when nothing matches, so an empty or unknown stored value leaves the box
        ' blank and the row untouched. If codes repeat, the last matching index wins; for example,
        ' "3" in the V/F list gives index 2, "Constant HP".
        Dim selected_index As Integer = -1
        For ind As Integer = 0 To drop_down_list_names.Count - 1
            If selected_value = drop_down_list_values(ind) Then selected_index = ind
            ' Each item carries the display name for ToString and the code that the selection
            ' handler writes to the row.
            Dim dyn_cbitem = New dynamicCBItem(drop_down_list_names(ind), drop_down_list_values(ind))
            dataEditBox.Items.Add(dyn_cbitem)
        Next
        ' The handler is attached before SelectedIndex is set, so setting the initial selection
        ' fires it once and writes the same code back into the row.
        AddHandler dataEditBox.SelectedIndexChanged, AddressOf dynamicDriveCBL_SelectedIndexChanged
        ' The Items.Count check and the index check use And, so both sides are always evaluated;
        ' neither side has side effects, so that changes nothing here.
        If dataEditBox.Items.Count > 0 And selected_index >= 0 Then dataEditBox.SelectedIndex = selected_index

        If is_updateable Then
            If is_required Then
                dataEditBox.BackColor = System.Drawing.Color.Salmon
            End If
        Else
            ' ComboBox has no ReadOnly property, so non-editable drop-downs are disabled instead.
            dataEditBox.Enabled = False
        End If

        current_tab_page.Controls.Add(displayLabel)
        current_tab_page.Controls.Add(dataEditBox)

        ' The box is returned through the function name; the callers in this file ignore the
        ' result.
        AddDropDownControlsToTab = dataEditBox

    End Function

    ''' <summary>
    ''' Reads the NamePlateTag and the selected dynamicCBItem through late binding on sender, then
    ''' stores the item's code in the tagged column of the tagged row. Any exception is caught and
    ''' dropped, leaving the row unchanged: a missing column, a tag that is not a NamePlateTag, or
    ''' no selected item (which makes _itemTag a member access on Nothing).
    ''' </summary>
    Private Sub dynamicDriveCBL_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim tagRef As NamePlateTag = sender.Tag
            Dim selectedRef As dynamicCBItem = sender.selectedItem
            tagRef.row(tagRef.field) = selectedRef._itemTag
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A ComboBox item whose ToString returns _itemName, which the ComboBox displays. _itemTag
    ''' holds the value written to the row, and in this file that is always one of the string codes.
    ''' </summary>
    Public Class dynamicCBItem
        Public _itemName As String
        Public _itemTag As Object
        Public Sub New(ByVal item_name As String, ByVal item_tag As Object)
            _itemName = item_name
            _itemTag = item_tag
        End Sub
        Public Overrides Function ToString() As String
            ToString = _itemName
        End Function
    End Class
#End Region

#End Region
#End Region


End Class
''' <summary>
''' Plain holder pairing an object reference with an integer hash code and a name; it has no
''' behaviour of its own.
''' </summary>
Public Class OpenFormAttributes
    Public Property hashCode As Integer
    Public Property ref As Object
    Public Property name As String
End Class

''' <summary>
''' Mutable holder made entirely of public fields. Ids, names, sequence numbers and even
''' numberOfTests are kept as strings.
''' </summary>
Public Class belmemexTechSummaryAttribs
    Public belmemex_as_sect_id As String
    Public rstat_type_code As String
    Public belmemex_as_type_name As String
    Public belmemex_tech_class_id As String
    Public belmemex_class_name As String
    Public belmemex_as_sect_name As String
    Public test_type_id As String
    Public test_name As String
    Public test_ordering_seq As String
    Public rightTabPageLoaded As Boolean
    Public spreadRef As FarPoint.Win.Spread.FpSpread
    Public dataButtonSelected As Boolean
    Public dataMethodCall As String
    Public numberOfTests As String
    Public testSelectionButtonSelected As String
    Public testSelectionMethodCall As String
    Public min_gmt As String
    Public max_gmt As String
    Public driveEnabled As Boolean
    ''' <summary>
    ''' An array field with no initialiser, so it is Nothing until assigned; testLocSelectedIndex
    ''' likewise starts at 0.
    ''' </summary>
    Public test_loc_names() As String
    Public testLocSelectedIndex As Integer
    Public lc_aa_local_as As String
    Public ScalarDataset As DataSet
    ''' <summary>
    ''' Only these three fields have initialisers. The other strings start as Nothing, the Booleans
    ''' as False, and the object references as Nothing.
    ''' </summary>
    Public maxDateSet As Boolean = False
    Public maxDateValue As String = ""
    Public maxDateDisplayValue As String = ""
End Class

End Namespace
