Imports ZenroLin
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits BelmemexForm


#Region "Drive Information"

    Private Sub AddDriveTab(ByVal drive_info_datatable As DataTable, ByVal is_updateable As Boolean, ByVal belmemex_as_type_id As String)
        'This sub assumes an appropriate drive DataTable was passed in to it (i.e. one that contains at least one row of data with at least some reasonable values).
        Dim row_position As Integer = 30
        ' An existing Drive tab is reused and not cleared here. Call clearDriveTabContent before
        ' rebuilding, or the new controls are added over the old ones at the same positions.
        Dim drive_tab As TabPage = getDriveTab()

        If drive_tab Is Nothing Then
            ' The page is created only on first use, and later calls reuse it in its existing
            ' place among the tabs.
            drive_tab = New TabPage()
            drive_tab.Text = Global.belmemex.util.MultiLang.Translate("Drive")
            Me.TabControl1.TabPages.Add(drive_tab)
        End If

        'Add the Has Drive CheckBox (and set whether it is checked or disabled based on the is_updateable flag)
        addDriveCheckBoxToStaticTabs(drive_tab, row_position, Global.belmemex.util.MultiLang.Translate("Has Drive"), "", is_updateable)
        'Increase the row position after adding the checkbox
        row_position += 30

        'Add the Horizontal Border after the Checkbox
        AddBorderControlsToTab(drive_tab, row_position)

        'Drive Manufacturer Information I.E. (Manufacturer, Model, Serial)
        AddDriveManufactureToTab(drive_tab, row_position, drive_info_datatable, is_updateable)

        ' The type id picks the nameplate groups. "1" adds stator only, "2" adds stator plus field
        ' and field regulator, and "4" adds armature plus field and field regulator. Any other id,
        ' including Nothing, gets the manufacturer group alone. Each group is preceded by a border
        ' that advances row_position by 30.
        Select Case belmemex_as_type_id
            Case "1"
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveStatorToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
            Case "2"
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveStatorToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveFieldToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveFieldRegulatorInputToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
            Case "4"
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveArmatureToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveFieldToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
                'Add a Horizontal Border to Break Control Groups
                AddBorderControlsToTab(drive_tab, row_position)
                AddDriveFieldRegulatorInputToTab(drive_tab, row_position, drive_info_datatable, is_updateable)
        End Select
        'Add a title to the drive tab (title is just blank for now)
        AddTitleControlsToTab(drive_tab, " ", row_position)

        'Ensure that the new drive tab can be scrolled in case the content is too long to fit in the window
        drive_tab.AutoScroll = True

        'Mark the drive controls as required or not depending on the Has Drive checkbox
        setDriveTabControlsRequired()
    End Sub

    Private Function getDriveTab() As TabPage
        Dim drive_tab As TabPage = Nothing
        ' Enumeration errors are swallowed, and they also yield Nothing, the same result as having
        ' no Drive tab.
        Try
            For Each current_tab As TabPage In TabControl1.TabPages
                ' Matching is on the translated caption, so the tab must have been created with
                ' the same Translate("Drive") text, as AddDriveTab does. The first match wins.
                If current_tab.Text = Global.belmemex.util.MultiLang.Translate("Drive") Then
                    drive_tab = current_tab
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return drive_tab
    End Function

    Private Sub clearDriveTabContent()
        Dim drive_tab As TabPage = getDriveTab()
        Try
            If Not drive_tab Is Nothing Then
                ' The tab page itself stays in place, so getDriveTab still finds it and
                ' AddDriveTab refills it.
                drive_tab.Controls.Clear()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes required and colour for every TextBox and ComboBox already on the drive tab,
    ''' using _driverCB and each tag's drive_required. It only sees controls that exist when it
    ''' runs, so AddDriveTab calls it last. is_updateable is not consulted here: a read-only box
    ''' with drive_required turns Salmon when Has Drive is checked, and every box turns White
    ''' otherwise.
    ''' </summary>
    Private Sub setDriveTabControlsRequired()
        Dim drive_tab As TabPage = getDriveTab()
        ' Any exception ends the loop silently, for example when _driverCB is Nothing or a
        ' control's Tag lacks these members. Controls not yet visited keep their current colour
        ' and required flag.
        Try
            If Not drive_tab Is Nothing Then
                For Each cur_ctrl As Control In drive_tab.Controls
                    'Ensure these are the right data controls by checking if they are TextBoxes or Comboboxes
                    If cur_ctrl.GetType Is GetType(TextBox) Or cur_ctrl.GetType Is GetType(ComboBox) Then
                        ' Tag is Object, so drive_required and required resolve at run time. The
                        ' range text boxes never set drive_required, so after this runs their
                        ' required flag depends on NamePlateTag's default for drive_required, not
                        ' on the is_required they were built with.
                        If _driverCB.Checked And cur_ctrl.Tag.drive_required Then
                            cur_ctrl.Tag.required = True
                            cur_ctrl.BackColor = Color.Salmon
                        Else
                            cur_ctrl.Tag.required = False
                            cur_ctrl.BackColor = Color.White
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds a New Static Control (i.e. a Label) Title to the selected TabPage (i.e. the Description Tab, the Motor Tab, etc...)
    ''' </summary>
    ''' <param name="current_tab_page"></param>
    ''' <param name="label_text"></param>
    ''' <param name="row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddTitleControlsToTab(ByVal current_tab_page As TabPage, ByVal label_text As String, ByVal row_position As Integer)
        Dim title_label As New Label()
        title_label.Text = label_text
        title_label.Location = New Point(30, row_position)
        title_label.Size = New Size(150, 16)
        title_label.Font = New Font("Microsoft Sans Serif", 9.75, FontStyle.Bold)

        current_tab_page.Controls.Add(title_label)
    End Sub

    ''' <summary>
    ''' Adds a New Static Control (i.e. a Label) Border to the selected TabPage to Break up Control Groups
    ''' </summary>
    ''' <param name="current_tab_page"></param>
    ''' <param name="row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddBorderControlsToTab(ByVal current_tab_page As TabPage, ByRef row_position As Integer, Optional ByRef increase_row_position As Boolean = True)
        'Draw a horizontal line to break up the groups of information
        Dim Border_Label As New Label()
        Border_Label.Location = New Point(30, row_position)
        Border_Label.Size = New Size(350, 16)
        Border_Label.BorderStyle = BorderStyle.Fixed3D
        ' AutoSize stays off so the 2-pixel height set next is kept, overriding the 16 from Size.
        ' At that height the Fixed3D border draws as an etched line.
        Border_Label.AutoSize = False
        Border_Label.Height = 2
        current_tab_page.Controls.Add(Border_Label)

        ' Every call shown uses the default, so each border takes one 30-pixel row.
        If increase_row_position Then
            'Increase the position for the next control by multiples of 30
            row_position += 30
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the table has no rows, lacks the column, or holds DBNull, and trims
    ''' everything else, so " 460 " becomes "460". The guard covers only this read. Callers still
    ''' pass Rows(0) as the tag row, so the table needs a row anyway.
    ''' </summary>
    Private Function getDataRowValue(ByVal drive_datatable As DataTable, ByVal column_name As String) As String
        'Ensure that the datatable contains at least one row before trying to access any data from the datatable
        Dim out_val As String = ""
        If (drive_datatable.Rows.Count > 0) And drive_datatable.Columns.Contains(column_name) Then
            ' Only the first row is read, and any later rows are ignored.
            out_val = drive_datatable.Rows(0).Item(column_name).ToString.Trim
        End If
        Return out_val
    End Function

    ''' <summary>
    ''' Adds the New Manufacturer Information Group of Controls (I.E. Manufacturer, Model, Serial) (NOTE: pass this method an empty datatable to add a new value row and add the new information to that table)
    ''' </summary>
    ''' <param name="tab_to_add_controls_to"></param>
    ''' <param name="return_next_control_row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddDriveManufactureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer, ByVal drive_datatable As DataTable, ByVal is_updateable As Boolean)
        'Drive Manufacturer
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Manufacturer"), getDataRowValue(drive_datatable, "manufacturer"), "", "manufacturer", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Drive Model
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Model"), getDataRowValue(drive_datatable, "model"), "", "model", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Drive Serial
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Serial"), getDataRowValue(drive_datatable, "serial"), "", "serial", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Drive Asset Identification
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Drive Asset ID"), getDataRowValue(drive_datatable, "asset_identification"), "", "asset_identification", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, False)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Adds the New Stator Information Group of Controls (NOTE: pass this method an empty datatable to add a new value row and add the new information to that table)
    ''' </summary>
    ''' <param name="tab_to_add_controls_to"></param>
    ''' <param name="return_next_control_row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddDriveStatorToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer, ByVal drive_datatable As DataTable, ByVal is_updateable As Boolean)

        'Stator Output Voltage
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Output Voltage"), getDataRowValue(drive_datatable, "stator_voltage"), "V", "stator_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Stator Output Current
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Output Current"), getDataRowValue(drive_datatable, "stator_current"), "A", "stator_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Stator Horsepower
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Horsepower"), getDataRowValue(drive_datatable, "stator_horse_power"), "HP", "stator_horse_power", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        ' Display names pair with values by position, and the values are what vf_mode stores.
        ' Reordering one list without the other changes what gets saved. The names are shown
        ' untranslated.
        Dim list_of_V_F_names As New List(Of String)({"Constant Torque", "Variable Torque", "Constant HP"})
        Dim list_of_V_F_values As New List(Of String)({"1", "2", "3"})

        'V/F Mode
        AddDropDownControlsToTab(Global.belmemex.util.MultiLang.Translate("V/F Mode"), getDataRowValue(drive_datatable, "vf_mode"), "vf_mode", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, list_of_V_F_names, list_of_V_F_values)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Stator Output Frequency
        AddTextBoxRangeControlsToTab(Global.belmemex.util.MultiLang.Translate("Output Frequency Range"), "Hz", "stator_min_frequency", getDataRowValue(drive_datatable, "stator_min_frequency"), "stator_max_frequency", getDataRowValue(drive_datatable, "stator_max_frequency"), drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Adds the New Armature Information Group of Controls (NOTE: pass this method an empty datatable to add a new value row and add the new information to that table)
    ''' </summary>
    ''' <param name="tab_to_add_controls_to"></param>
    ''' <param name="return_next_control_row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddDriveArmatureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer, ByVal drive_datatable As DataTable, ByVal is_updateable As Boolean)
        'Armature Voltage
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Armature Voltage"), getDataRowValue(drive_datatable, "armature_voltage"), "VDC", "armature_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Armature Current
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Armature Current"), getDataRowValue(drive_datatable, "armature_current"), "ADC", "armature_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Kilowatts
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("kilowatts"), getDataRowValue(drive_datatable, "armature_kilowatts"), "KW", "armature_kilowatts", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Horsepower
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Horsepower"), getDataRowValue(drive_datatable, "armature_horse_power"), "HP", "armature_horse_power", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Adds the New Field Information Group of Controls (NOTE: pass this method an empty datatable to add a new value row and add the new information to that table)
    ''' </summary>
    ''' <param name="tab_to_add_controls_to"></param>
    ''' <param name="return_next_control_row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddDriveFieldToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer, ByVal drive_datatable As DataTable, ByVal is_updateable As Boolean)
        'Field Voltage
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Field Voltage"), getDataRowValue(drive_datatable, "field_voltage"), "VDC", "field_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Field Current
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Field Current"), getDataRowValue(drive_datatable, "field_current"), "ADC", "field_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Adds the New Field Regulator Information Group of Controls (NOTE: pass this method an empty datatable to add a new value row and add the new information to that table)
    ''' </summary>
    ''' <param name="tab_to_add_controls_to"></param>
    ''' <param name="return_next_control_row_position"></param>
    ''' <remarks></remarks>
    Private Sub AddDriveFieldRegulatorInputToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer, ByVal drive_datatable As DataTable, ByVal is_updateable As Boolean)
        'Field Regulator Voltage
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Field Regulator Voltage"), getDataRowValue(drive_datatable, "field_reg_voltage"), "V", "field_reg_voltage", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        'Field Regulator Input Current
        AddTextBoxControlsToTab(Global.belmemex.util.MultiLang.Translate("Field Regulator Current"), getDataRowValue(drive_datatable, "field_reg_current"), "A", "field_reg_current", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable)

        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30

        ' These lists pair by position in the same way as the V/F lists, and field_reg_type stores
        ' "1" to "3".
        Dim list_of_field_reg_names As New List(Of String)({"Full Wave", "Half Wave", "PWM"})
        Dim list_of_field_reg_values As New List(Of String)({"1", "2", "3"})

        'Field Regulator Type
        AddDropDownControlsToTab(Global.belmemex.util.MultiLang.Translate("Field Regulator Type"), getDataRowValue(drive_datatable, "field_reg_type"), "field_reg_type", drive_datatable.Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, is_updateable, list_of_field_reg_names, list_of_field_reg_values)
        'Increase the position for the next control by multiples of 30
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Adds the necessary static controls to show a minimum and maximum range in one column next to two text boxes for each side of a range (i.e. the minimum frequency and maximum frequency of the Stator Output)
    ''' </summary>
    ''' <param name="label_text"></param>
    ''' <param name="units_text"></param>
    ''' <param name="field_name_min"></param>
    ''' <param name="min_data_val"></param>
    ''' <param name="field_name_max"></param>
    ''' <param name="max_data_val"></param>
    ''' <param name="tag_datarow"></param>
    ''' <param name="current_tab_page"></param>
    ''' <param name="row_position"></param>
    ''' <param name="is_required"></param>
    ''' <param name="is_updateable"></param>
    ''' <remarks></remarks>
    Private Sub AddTextBoxRangeControlsToTab(ByVal label_text As String,
                                             ByVal units_text As String,
                                             ByVal field_name_min As String,
                                             ByVal min_data_val As String,
                                             ByVal field_name_max As String,
                                             ByVal max_data_val As String,
                                             ByVal tag_datarow As DataRow,
                                             ByVal current_tab_page As TabPage,
                                             ByRef row_position As Integer,
                                             ByVal is_required As Boolean,
                                             ByVal is_updateable As Boolean)
        Dim frequency_label As New Label()
        frequency_label.Text = label_text
        frequency_label.Location = New Point(30, row_position)
        frequency_label.Size = New Size(150, 16)

        Dim textbox_dimensions As New Size(50, 16)

        'Create the Minimum Input Value (NOTE: This is intentionally called D-R-I-V-E)
        _driveMinFreqTB = New TextBox
        ' With the label spanning x 30 to 180, the min box spans 190 to 240, the "-" spans 250 to
        ' 280 and the max box spans 290 to 340. Units start at 350, the same units column as
        ' single text boxes.
        _driveMinFreqTB.Location = New Point(frequency_label.Right + 10, row_position)
        _driveMinFreqTB.Text = min_data_val
        _driveMinFreqTB.Size = textbox_dimensions
        _driveMinFreqTB.Name = "driveMinFreqTB"
        _driveMinFreqTB.Tag = New NamePlateTag()
        _driveMinFreqTB.Tag.row = tag_datarow
        _driveMinFreqTB.Tag.field = field_name_min
        _driveMinFreqTB.Tag.required = is_required

        If is_updateable Then
            If is_required Then
                _driveMinFreqTB.BackColor = Color.Salmon
            End If
        Else
            _driveMinFreqTB.ReadOnly = True
        End If

        'Create the Minimum Input Value Label
        Dim driveMinFreqLabel As New Label
        driveMinFreqLabel.Text = "Min"
        ' The Min and Max captions sit one row below the boxes. The caller adds another 30 after
        ' this method's own 30, so a range placed at y uses rows y and y+30, and the next control
        ' starts at y+60.
        driveMinFreqLabel.Location = New Point(frequency_label.Right + 10, row_position + 30)
        driveMinFreqLabel.Size = textbox_dimensions
        driveMinFreqLabel.TextAlign = ContentAlignment.MiddleCenter


        'Create the "-" between min and max value
        Dim MinMaxRangeLabel As New Label
        MinMaxRangeLabel.Text = "-"
        MinMaxRangeLabel.Location = New Point(_driveMinFreqTB.Right + 10, row_position)
        MinMaxRangeLabel.Size = New Size(30, 16)
        MinMaxRangeLabel.TextAlign = ContentAlignment.MiddleCenter

        'Create the Maximum Input Value
        _driveMaxFreqTB = New TextBox
        _driveMaxFreqTB.Location = New Point(MinMaxRangeLabel.Right + 10, row_position)
        _driveMaxFreqTB.Text = max_data_val
        _driveMaxFreqTB.Size = textbox_dimensions
        _driveMaxFreqTB.Name = "driveMaxFreqTB"
        _driveMaxFreqTB.Tag = New NamePlateTag()
        _driveMaxFreqTB.Tag.row = tag_datarow
        _driveMaxFreqTB.Tag.field = field_name_max
        _driveMaxFreqTB.Tag.required = is_required

        If is_updateable Then
            If is_required Then
                _driveMaxFreqTB.BackColor = Color.Salmon
            End If
        Else
            _driveMaxFreqTB.ReadOnly = True
        End If

        'Create the Maximum Input Value Label
        Dim driveMaxFreqLabel As New Label
        driveMaxFreqLabel.Text = "Max"
        driveMaxFreqLabel.Location = New Point(MinMaxRangeLabel.Right + 10, row_position + 30)
        driveMaxFreqLabel.Size = textbox_dimensions
        driveMaxFreqLabel.TextAlign = ContentAlignment.MiddleCenter

        'Create the Units Description Label
        Dim UnitsLabel As New Label
        UnitsLabel.Text = units_text
        UnitsLabel.Location = New Point(_driveMaxFreqTB.Right + 10, row_position)
        UnitsLabel.Size = New Size(40, 16)

        'Add the necessary event handlers for the input controls
        AddHandler _driveMinFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMinFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMinFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        AddHandler _driveMaxFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMaxFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMaxFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        current_tab_page.Controls.Add(frequency_label)
        current_tab_page.Controls.Add(_driveMinFreqTB)
        current_tab_page.Controls.Add(MinMaxRangeLabel)
        current_tab_page.Controls.Add(_driveMaxFreqTB)
        current_tab_page.Controls.Add(UnitsLabel)
        current_tab_page.Controls.Add(driveMinFreqLabel)
        current_tab_page.Controls.Add(driveMaxFreqLabel)

        'Increase the position for the next control by multiples of 30
        row_position += 30
    End Sub

    ''' <summary>
    ''' row_position is ByVal here, unlike in the range and border helpers, so every caller advances
    ''' it by 30 itself after this call.
    ''' </summary>
    Private Sub AddTextBoxControlsToTab(ByVal label_text As String, ByVal data_val As String, ByVal units_text As String,
                                            ByVal field_name As String, ByVal tag_datarow As DataRow,
                                            ByVal current_tab_page As TabPage, ByVal row_position As Integer,
                                            ByVal is_required As Boolean, ByVal is_updateable As Boolean,
                                            Optional ByVal is_numeric As Boolean = True)
        Dim this_textbox_label As New Label()
        this_textbox_label.Text = label_text
        this_textbox_label.Location = New Point(30, row_position)
        this_textbox_label.Size = New Size(150, 16)

        Dim this_textbox_text As New TextBox()
        ' With the 150-wide label at x 30, the text box spans x 190 to 340 and the units label
        ' starts at 350.
        this_textbox_text.Location = New Point(this_textbox_label.Right + 10, row_position)
        this_textbox_text.Text = data_val
        this_textbox_text.Size = New Size(150, 16)

        Dim units_label As New Label()
        units_label.Text = units_text
        units_label.Location = New Point(this_textbox_text.Right + 10, row_position)
        units_label.Size = New Size(40, 16)

        'Add the Tag to the TextBox
        this_textbox_text.Tag = New NamePlateTag()
        this_textbox_text.Tag.row = tag_datarow
        this_textbox_text.Tag.field = field_name
        this_textbox_text.Tag.required = is_required
        ' drive_required keeps the original requirement, so setDriveTabControlsRequired can switch
        ' required off and back on as Has Drive changes.
        this_textbox_text.Tag.drive_required = is_required

        ' Required boxes are coloured only when editable. Read-only boxes keep the default colour
        ' until setDriveTabControlsRequired recolours them.
        If is_updateable Then
            If is_required Then
                this_textbox_text.BackColor = Color.Salmon
            End If
        Else
            this_textbox_text.ReadOnly = True
        End If

        current_tab_page.Controls.Add(this_textbox_label)
        ' is_numeric defaults to True. Only the manufacturer group passes False, so its boxes get
        ' the general asset text handlers instead of the numeric ones.
        If is_numeric Then
            AddHandler this_textbox_text.KeyPress, AddressOf StaticTextBoxNumData_KeyPress
            AddHandler this_textbox_text.LostFocus, AddressOf StaticTextBoxNumData_LostFocus
            AddHandler this_textbox_text.KeyUp, AddressOf StaticTextBoxNumData_KeyUp
        Else
            AddHandler this_textbox_text.KeyUp, AddressOf TextBoxAsset_KeyUp
            AddHandler this_textbox_text.LostFocus, AddressOf TextBoxAsset_LostFocus
            AddHandler this_textbox_text.KeyPress, AddressOf TextBoxAsset_KeyPress
        End If
        current_tab_page.Controls.Add(this_textbox_text)
        current_tab_page.Controls.Add(units_label)
    End Sub

    Private Function AddDropDownControlsToTab(ByVal label_text As String, ByVal selected_value As String, ByVal field_name As String, ByVal tag_datarow As DataRow, ByVal current_tab_page As TabPage, ByVal row_position As Integer, ByVal is_required As Boolean, ByVal is_updateable As Boolean, ByVal drop_down_list_names As List(Of String), ByVal drop_down_list_values As List(Of String)) As ComboBox
        Dim this_combox_label As New Label()
        this_combox_label.Text = label_text
        this_combox_label.Location = New Point(30, row_position)
        this_combox_label.Size = New Size(150, 16)

        Dim this_combobox As New ComboBox
        this_combobox.Location = New Point(this_combox_label.Right + 10, row_position)
        this_combobox.Size = New Size(150, 16)
        ' DropDownList stops the user from typing text that is not one of the listed items.
        this_combobox.DropDownStyle = ComboBoxStyle.DropDownList

        this_combobox.Tag = New NamePlateTag()
        this_combobox.Tag.row = tag_datarow
        this_combobox.Tag.field = field_name
        this_combobox.Tag.required = is_required
        this_combobox.Tag.drive_required = is_required

        ' A value of -1 means no stored value matched, so the box opens with nothing selected.
        Dim selected_index_val As Integer = -1
        ' Matching is on the stored value, not the display name. drop_down_list_values needs at
        ' least as many entries as drop_down_list_names, and when values repeat the last match
        ' wins.
        For index_val As Integer = 0 To drop_down_list_names.Count - 1
            If selected_value = drop_down_list_values(index_val) Then
                selected_index_val = index_val
            End If
            Dim cbox_item As New dynamicCBItem(drop_down_list_names(index_val), drop_down_list_values(index_val))
            this_combobox.Items.Add(cbox_item)
        Next
        ' The handler is attached before the stored value is selected, so that first selection
        ' already fires it and writes the item's _itemTag back into the row. When no stored value
        ' matched, nothing is selected and the row is not touched from here.
        AddHandler this_combobox.SelectedIndexChanged, AddressOf dynamicDriveCBL_SelectedIndexChanged

        If ((this_combobox.Items.Count > 0) And (selected_index_val >= 0)) Then
            this_combobox.SelectedIndex = selected_index_val
        End If

        If is_updateable Then
            If is_required Then
                this_combobox.BackColor = Color.Salmon
            End If
        Else
            ' ComboBox has no ReadOnly, so a box that cannot be updated is disabled instead, and
            ' the user cannot change its selection.
            this_combobox.Enabled = False
        End If

        current_tab_page.Controls.Add(this_combox_label)
        current_tab_page.Controls.Add(this_combobox)

        Return this_combobox
    End Function

    Private Sub dynamicDriveCBL_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            ' sender is late-bound. A cleared selection (SelectedItem is Nothing) or a field the
            ' row lacks throws on the write, the exception is swallowed, and the row value stays
            ' as it was.
            Dim sel_tag As NamePlateTag = CType(sender.Tag, NamePlateTag)
            Dim sel_value As dynamicCBItem = CType(sender.selectedItem, dynamicCBItem)
            ' The tag holds the shared DataRow, so the choice lands in the passed table's first
            ' row immediately.
            sel_tag.row.Item(sel_tag.field) = sel_value._itemTag

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
End Namespace
