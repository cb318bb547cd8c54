' Builds the edit form's Segment, RT Config and Drive tab pages at run time. It places labels,
' text boxes, combo boxes and separators at fixed positions and binds each input control to a
' field of a row in _dsSegment. AddStaticTabs fills the Segment tab. When the segment has a drive,
' AddHasDriveCBToStaticTab adds a disabled checkbox and a drive type list whose values 1, 2 and 4
' are the ids AddDriveTab switches on. AddDriveTab passes one row_position by reference through
' the section helpers, each adding 30 pixels per row, so sections stack in call order. The helpers
' that bind fields read row 0 of their table, so those tables need at least one row before these
' run.
Imports belmemex.util
Imports belmemex.Entities
Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits BelmemexForm

    Private Sub AddStaticTabs()
        'BEGIN STATIC TAB
        Dim segment_tab As New TabPage(MultiLang.Translate("Segment"))
        Dim segment_value As String = ""
        ' The first row is labelled Folder Type unless the active selection is a segment.
        Dim label_text As String = MultiLang.Translate("Folder Type")
        If UI.activeselection.segment.isSegment Then
            label_text = MultiLang.Translate("Segment Type")
        End If
        segment_value = GetSegmentValue("sg_type_name")
        ' Each AddTextBoxControlsToTab call places one row at the given y position; the static
        ' rows sit at 30, 60 and 90.
        AddTextBoxControlsToTab(label_text, segment_value, "", "sg_type_name", _dsSegment.Tables("segment").Rows(0), segment_tab, 30, False, False, False, 2, 32)

        segment_value = GetSegmentValue("user_tag_ident")
        AddTextBoxControlsToTab(MultiLang.Translate("Name"), segment_value, "", "user_tag_ident", _dsSegment.Tables("segment").Rows(0), segment_tab, 60, True, True, False, 2, 100)

        ' The parent UUID is stored in the form field, not just used locally, and the Location row
        ' shows the name looked up by site and that UUID.
        _parentSegmentUUID = GetParentSegmentUUID(_segmentSite, _segmentUUID)
        segment_value = GetSegmentName(_segmentSite, _parentSegmentUUID)
        AddTextBoxControlsToTab(MultiLang.Translate("Location"), segment_value, "", "Location", _dsSegment.Tables("segment").Rows(0), segment_tab, 90, False, False, False, 2, 32)

        ' The static tab steps 30 per row. The drive checkbox takes 120 and the drive type list,
        ' when there is a drive, 150, so anything after them starts at 150 or 180.
        Dim row_position As Integer = 120
        ' Only segments get the drive checkbox; otherwise the next section starts at 120.
        If UI.activeselection.segment.isSegment Then
            AddHasDriveCBToStaticTab(segment_tab, row_position, _segmentHasDrive)
            row_position = If(_segmentHasDrive, 180, 150)
        End If

        ' The EAM section is added only when the row's sg_db_site equals this literal and an EAC
        ' UUID is set. VB's And evaluates both sides, so the row lookup runs even when the UUID is
        ' empty.
        If _dsSegment.Tables("segment").Rows(0).Item("sg_db_site") = "0000000000000000" And _segmentEACUUID <> Guid.Empty Then
            setupEAMSection(segment_tab, row_position)
        End If

        TabControl1.Controls.Add(segment_tab)
        'END STATIC TAB
        If _allowJCCRTCode Then
            ' Every RT Config row reads Rows(0) of segment_rt_configs or segment_rt_dv. If either
            ' table has no row, the exception jumps to the handler before the tab is added, so the
            ' form simply opens without this tab.
            Try
                Dim rtConfig_tab As New TabPage("RT Config")
                segment_value = GetSegmentRTConfigs("user_tag_ident")
                ' Rows sit at 30 to 150 in steps of 30; the Name row binds to segment_rt_configs
                ' and the network rows to segment_rt_dv.
                AddTextBoxControlsToTab("Name", segment_value, "", "user_tag_ident", _dsSegment.Tables("segment_rt_configs").Rows(0), rtConfig_tab, 30, False, True, True, 2, 32)
                segment_value = GetSegmentRTDVValue("rt_ip")
                AddTextBoxControlsToTab("IP Address", segment_value, "", "rt_ip", _dsSegment.Tables("segment_rt_dv").Rows(0), rtConfig_tab, 60, False, True, True, 2, 32)
                segment_value = GetSegmentRTDVValue("rt_port")
                AddTextBoxControlsToTab("Port Address", segment_value, "", "rt_port", _dsSegment.Tables("segment_rt_dv").Rows(0), rtConfig_tab, 90, False, True, True, 2, 32)
                segment_value = GetSegmentRTDVValue("gateway_ip")
                AddTextBoxControlsToTab("Gateway IP", segment_value, "", "gateway_ip", _dsSegment.Tables("segment_rt_dv").Rows(0), rtConfig_tab, 120, False, True, True, 2, 32)
                segment_value = GetSegmentRTDVValue("gateway_port")
                AddTextBoxControlsToTab("Gateway Port", segment_value, "", "gateway_port", _dsSegment.Tables("segment_rt_dv").Rows(0), rtConfig_tab, 150, False, True, True, 2, 32)

                TabControl1.Controls.Add(rtConfig_tab)
            Catch ex As Exception
                Debug.DisplayError(ex, "adding statis tab")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds a Has Drive indicator at row_position and, for a segment with a drive, the drive asset
    ''' type list one row below it. The checkbox is disabled, so it shows the loaded flag rather
    ''' than editing it. Both controls are kept in form fields.
    ''' </summary>
    Public Sub AddHasDriveCBToStaticTab(ByVal current_tab_page As TabPage, ByVal row_position As Integer, ByVal segment_has_drive As Boolean)
        'ADD CHECKBOX FOR HAS DRIVE
        _hasDriveCB = New CheckBox
        _hasDriveCB.Checked = segment_has_drive
        _hasDriveCB.Enabled = False
        _hasDriveCB.Text = "Has Drive"
        _hasDriveCB.Location = New Drawing.Point(30, row_position)
        _hasDriveCB.Size = New Drawing.Size(150, 16)
        current_tab_page.Controls.Add(_hasDriveCB)

        'ADD DROP DOWN LIST FOR DRIVE ASSET TYPE
        If segment_has_drive Then
            'IF HAS DRIVE IS CHECKED, PUT DRIVE ASSET TYPE CBL ON THE PAGE
            _driveAssetCBL = New ComboBox

            ' Values 1, 2 and 4 are the ids AddDriveTab handles as cases. A loaded type id outside
            ' them leaves the list with no selection.
            Dim dd_names As New List(Of String) From {"AC Induction Motor", "Synch Motor", "DC Motor"}
            Dim dd_values As New List(Of String) From {"1", "2", "4"}
            Dim selected_value As String = _dsSegment.Tables("drive_on_segment").Rows(0).Item("belmemex_as_type_id")

            ' Passing False for updateable disables the list. The ComboBox created above is
            ' replaced by the returned control.
            _driveAssetCBL = AddDropDownControlsToTab(MultiLang.Translate("Drive Asset Type"), selected_value, "belmemex_as_type_id", _dsSegment.Tables("drive_on_segment").Rows(0), current_tab_page, row_position + 30, False, False, dd_names, dd_values)
        End If
    End Sub

    ''' <summary>
    ''' Adds a label at x 30 and a combo at x 190 (label right edge 180 plus 10) on the same row. It
    ''' fills the combo with dynamicCBItem name/value pairs, preselects the item whose value equals
    ''' selected_value, and returns the combo. The lists are matched by index, so the values list
    ''' must be at least as long as the names list.
    ''' </summary>
    Private Function AddDropDownControlsToTab(ByVal label_text As String, ByVal selected_value As String, ByVal field_name As String, ByVal tag_datarow As DataRow, ByVal current_tab_page As TabPage, ByVal row_position As Integer, _
                                              ByVal is_required As Boolean, ByVal is_updateable As Boolean, _
                                              ByVal drop_down_list_names As List(Of String), ByVal drop_down_list_values As List(Of String)) As ComboBox

        Dim label_control As New Label
        Dim dropdown_control As New ComboBox
        'LABELS
        label_control.Text = label_text
        label_control.Location = New Drawing.Point(30, row_position)
        label_control.Size = New Drawing.Size(150, 16)

        'DROPDOWN
        dropdown_control.Location = New Drawing.Point(label_control.Right + 10, row_position)
        dropdown_control.Size = New Drawing.Size(150, 16)
        ' DropDownList style blocks free text, so only listed values can be chosen.
        dropdown_control.DropDownStyle = ComboBoxStyle.DropDownList

        ' The NamePlateTag links the combo to its DataRow, column name and required flag. Tag is
        ' typed Object, so the member sets below are late bound.
        Dim temp_tag As New NamePlateTag
        dropdown_control.Tag = temp_tag
        dropdown_control.Tag.row = tag_datarow
        dropdown_control.Tag.field = field_name
        dropdown_control.Tag.required = is_required

        ' A value of -1 means no match. Example: selected_value "2" against values {"1","2","4"}
        ' gives index 1. An empty selected_value is skipped, so nothing is preselected.
        Dim selected_index_order As Integer = -1
        For i As Integer = 0 To drop_down_list_names.Count - 1 Step 1
            If selected_value <> "" Then
                If selected_value = drop_down_list_values.Item(i) Then
                    selected_index_order = i
                End If
            End If
            Dim dyncbitem As New dynamicCBItem(drop_down_list_names.Item(i), drop_down_list_values.Item(i))
            dropdown_control.Items.Add(dyncbitem)
        Next
        ' The handler is attached before SelectedIndex is set, so preselecting an item raises
        ' SelectedIndexChanged once while the form is being built.
        AddHandler dropdown_control.SelectedIndexChanged, AddressOf dynamicDriveCBL_SelectedIndexChanged

        If dropdown_control.Items.Count > 0 And selected_index_order >= 0 Then
            dropdown_control.SelectedIndex = selected_index_order
        End If

        'formatting
        If is_updateable Then
            ' Only controls that are both updateable and required get the salmon highlight;
            ' controls that are not updateable are disabled whatever is_required says.
            If is_required Then
                dropdown_control.BackColor = Color.Salmon
            End If
        Else
            dropdown_control.Enabled = False
        End If

        current_tab_page.Controls.Add(label_control)
        current_tab_page.Controls.Add(dropdown_control)
        Return dropdown_control
    End Function
    ''' <summary>
    ''' Builds the Drive tab from the manufacturer rows, then separator-led sections chosen by asset
    ''' type id, then sets the form height. Traced for id 1: the manufacturer rows take 30 to 120
    ''' and leave 150, the border moves to 180, and the five stator rows leave 330, where the end
    ''' label goes. Any other id than 1, 2 or 4 gets only the manufacturer rows and leaves
    ''' _formHeight unchanged.
    ''' </summary>
    Private Sub AddDriveTab(ByVal belmemex_as_type_id As Integer)
        Dim drive_tab As New TabPage(MultiLang.Translate("Drive"))

        Dim row_position As Integer = 30

        AddDriveManufactureToTab(drive_tab, row_position)

        TabControl1.Controls.Add(drive_tab)

        Select Case belmemex_as_type_id
            Case 1
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveStatorToTab(drive_tab, row_position)
                _formHeight = 500
            ' Traced: stator rows end at 330, border 360, field rows 420, border 450, regulator
            ' rows 540.
            Case 2
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveStatorToTab(drive_tab, row_position)
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveFieldToTab(drive_tab, row_position)
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveFieldRegulatorInputToTab(drive_tab, row_position)
                _formHeight = 750
            ' Armature rows replace stator rows. Traced from 150: border 180, armature rows 300,
            ' border 330, field rows 390, border 420, regulator rows end at 510.
            Case 4
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveArmatureToTab(drive_tab, row_position)
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveFieldToTab(drive_tab, row_position)
                AddBorderControlsToTab(drive_tab, row_position, True)
                AddDriveFieldRegulatorInputToTab(drive_tab, row_position)
                _formHeight = 750
        End Select
        ' The blank bold label sits at the final row_position below the last field, so the
        ' AutoScroll area reaches past the last input.
        AddTitleControlsToTab(drive_tab, " ", row_position) 'End of drive

        drive_tab.HorizontalScroll.Visible = False
        drive_tab.VerticalScroll.Visible = True
        drive_tab.AutoScroll = True
        ' Only the height changes; the current width is kept.
        Me.Size = New System.Drawing.Size(Me.Size.Width, _formHeight)

    End Sub


    ''' <summary>
    ''' Draws a horizontal separator as a 350 by 2 label with a 3D border. AutoSize is turned off so
    ''' the 2 pixel height holds. row_position is ByRef, so with the default True the caller's next
    ''' row moves down 30.
    ''' </summary>
    Private Sub AddBorderControlsToTab(ByVal current_tab_page As TabPage, ByRef row_position As Integer, Optional ByRef increase_row_position As Boolean = True)
        Dim label_control As New Label
        label_control.Location = New Drawing.Point(30, row_position)
        label_control.Size = New Drawing.Size(350, 16)
        label_control.BorderStyle = BorderStyle.Fixed3D
        label_control.AutoSize = False
        label_control.Height = 2

        current_tab_page.Controls.Add(label_control)
        If increase_row_position Then
            row_position = row_position + 30
        End If
    End Sub

    ''' <summary>
    ''' row_position is ByVal here, so the caller's position does not move after the title.
    ''' </summary>
    Private Sub AddTitleControlsToTab(ByVal current_tab_page As TabPage, ByVal label_text As String, ByVal row_position As Integer)
        Dim label_control As New Label
        label_control.Text = label_text
        label_control.Location = New Drawing.Point(30, row_position)
        label_control.Size = New Drawing.Size(150, 16)
        label_control.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Bold)

        current_tab_page.Controls.Add(label_control)
    End Sub

    ''' <summary>
    ''' Adds the four identity rows from drive_on_segment and moves the caller's row down 30 after
    ''' each, 120 in all.
    ''' </summary>
    Private Sub AddDriveManufactureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)
        AddTextBoxControlsToTab(MultiLang.Translate("Manufacturer"), GetDriveOnSegmentValue("manufacturer"), "", "manufacturer", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Model"), GetDriveOnSegmentValue("model"), "", "model", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Serial"), GetDriveOnSegmentValue("serial"), "", "serial", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Drive Asset ID"), GetDriveOnSegmentValue("asset_identification"), "", "asset_identification", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30
    End Sub
    ''' <summary>
    ''' Stator section for types 1 and 2: three value rows, a V/F Mode list whose values 1 to 3 go
    ''' to vf_mode, and a frequency range row, 150 pixels in all.
    ''' </summary>
    Private Sub AddDriveStatorToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)
        AddTextBoxControlsToTab(MultiLang.Translate("Output Voltage"), GetDriveOnSegmentValue("stator_voltage"), "V", "stator_voltage", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 0, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Output Current"), GetDriveOnSegmentValue("stator_current"), "A", "stator_current", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), GetDriveOnSegmentValue("stator_horse_power"), "HP", "stator_horse_power", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        Dim dd_names As New List(Of String) From {"Constant Torque", "Variable Torque", "Constant HP"}
        Dim dd_values As New List(Of String) From {"1", "2", "3"}
        AddDropDownControlsToTab(MultiLang.Translate("V/F Mode"), GetDriveOnSegmentValue("vf_mode"), "vf_mode", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, dd_names, dd_values)
        return_next_control_row_position = return_next_control_row_position + 30

        ' One row holds both bounds, bound to stator_min_frequency and stator_max_frequency.
        AddTextBoxRangeControlsToTab(MultiLang.Translate("Output Frequency Range"), "Hz", "stator_min_frequency", GetDriveOnSegmentValue("stator_min_frequency"), "stator_max_frequency", GetDriveOnSegmentValue("stator_max_frequency"), _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True)
        return_next_control_row_position = return_next_control_row_position + 30
    End Sub
    ''' <summary>
    ''' Armature section, used only for type 4: four rows, 120 pixels.
    ''' </summary>
    Private Sub AddDriveArmatureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)
        AddTextBoxControlsToTab(MultiLang.Translate("Armature Voltage"), GetDriveOnSegmentValue("armature_voltage"), "VDC", "armature_voltage", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 0, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Armature Current"), GetDriveOnSegmentValue("armature_current"), "ADC", "armature_current", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("kilowatts"), GetDriveOnSegmentValue("armature_kilowatts"), "KW", "armature_kilowatts", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), GetDriveOnSegmentValue("armature_horse_power"), "HP", "armature_horse_power", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30
    End Sub
    ''' <summary>
    ''' Field section shared by types 2 and 4: two rows, 60 pixels.
    ''' </summary>
    Private Sub AddDriveFieldToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)
        AddTextBoxControlsToTab(MultiLang.Translate("Field Voltage"), GetDriveOnSegmentValue("field_voltage"), "VDC", "field_voltage", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Field Current"), GetDriveOnSegmentValue("field_current"), "ADC", "field_current", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30
    End Sub

    ''' <summary>
    ''' Regulator section for types 2 and 4: voltage and current rows plus a Field Regulator Type
    ''' list stored in field_reg_type, 90 pixels in all.
    ''' </summary>
    Private Sub AddDriveFieldRegulatorInputToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)
        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Voltage"), GetDriveOnSegmentValue("field_reg_voltage"), "V", "field_reg_voltage", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Current"), GetDriveOnSegmentValue("field_reg_current"), "A", "field_reg_current", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position = return_next_control_row_position + 30

        Dim dd_names As New List(Of String) From {"Full Wave", "Half Wave", "PWM"}
        Dim dd_values As New List(Of String) From {"1", "2", "3"}
        AddDropDownControlsToTab(MultiLang.Translate("Field Regulator Type"), GetDriveOnSegmentValue("field_reg_type"), "field_reg_type", _dsSegment.Tables("drive_on_segment").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, dd_names, dd_values)
        return_next_control_row_position = return_next_control_row_position + 30
    End Sub
End Class
End Namespace
