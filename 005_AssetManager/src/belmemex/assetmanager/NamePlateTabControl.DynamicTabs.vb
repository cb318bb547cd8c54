' Builds the dynamic name-plate tabs of this tab control from the asset DataSet: one TabPage per
' group row, ordered by np_ordering_seq, holding one labelled input per numeric or character data
' row of that group. initializeDynamicTabs drives the flow: setTabFieldDataOrder turns a group's
' as_num_data and as_chr_data rows into FieldsStructure values through
' buildFieldStructureFromDataRow, and list_style picks which of the three AddField methods lays
' each one out. Every input is named by its type code and carries a NamePlateTag holding its
' source DataRow, and moveFieldDriveInputControls later finds controls by those names. When
' lc_IsPending is "0" and _modifyRight is False, fields are shown read-only with no edit handlers.
Imports System.Data.SqlClient
Imports belmemex.util
Imports belmemex.bll.enums
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.entities
Imports Util.PdmObjects
Imports belmemex.tools
Imports ProcessLayerDef

Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits TabControl

    ''' <summary>
    ''' Lays out one editable-combo field as a row of three controls at y_location: the name label
    ''' at x=10, the combo 10 pixels right of the label's Right edge as read here, and the unit
    ''' label 5 pixels right of the combo.
    ''' </summary>
    Private Sub AddFieldAsCombobox(ByRef field_struct As FieldsStructure,
                                   ByRef dynamic_tab_page As TabPage,
                                   y_location As Integer)

        Dim new_label As New Label
        new_label.Location = New Point(10, y_location)
        new_label.Text = field_struct.name
        new_label.Size = New Size(185, 16)
        new_label.AutoSize = True
        new_label.Name = field_struct.ancTypeCode & "_label"

        Dim new_combobox As ComboBox = New ComboBox()
        new_combobox.Location = New Point(new_label.Right + 10, y_location)
        new_combobox.Size = New Size(165, 16)
        ' setupComboBox returns the control that is used from here on, so Name and Tag are set
        ' after the call. For combo and dropdown fields, belmemex_np_ref_id must be numeric, because
        ' CInt on the empty string stored for a null value throws.
        new_combobox = setupComboBox(CInt(field_struct.belmemex_np_ref_id), new_combobox, "combo", (field_struct.isRequired <> 0), field_struct.display_value, field_struct.dataBaseDataType)
        ' The Name is the bare type code and the labels add "_label" and "_eu_label".
        ' moveFieldDriveInputControls relies on this naming to find a field's three controls.
        new_combobox.Name = field_struct.ancTypeCode
        ' The tag keeps the source DataRow and the column name data_value with the control. It is
        ' created after setupComboBox because that call's return value replaces new_combobox.
        new_combobox.Tag = New NamePlateTag
        new_combobox.Tag.row = field_struct.row
        new_combobox.Tag.field = "data_value"

        new_combobox.BringToFront()

        Dim new_eu_label As New Label
        new_eu_label.Location = New Point(new_combobox.Right + 5, y_location)
        new_eu_label.Size = New Size(150, 16)
        new_eu_label.Text = field_struct.euType
        new_eu_label.Name = field_struct.ancTypeCode & "_eu_label"

        ' isRequired 1 marks a required field in salmon and 2 shades an optional one light cyan.
        ' Any value other than 0, 1 or 2 leaves the default colour and does not set Tag.required.
        Select Case field_struct.isRequired
            Case 0
                new_combobox.Tag.required = False
            Case 1
                new_combobox.BackColor = Color.Salmon
                new_combobox.Tag.required = True
            Case 2
                new_combobox.BackColor = Color.LightCyan
                new_combobox.Tag.required = False
        End Select

        If Not field_struct.upDateAble Then
            new_combobox.TabStop = False
        End If

        new_combobox.Tag.upDateAble = field_struct.upDateAble

        ' Read-only mode: a TextBox with the same Name, bounds and tag row stands in for the
        ' combo, and the combo itself is never added to the page. And does not short-circuit, so
        ' GetAssetFieldValue is called even when _modifyRight is True.
        If GetAssetFieldValue("lc_IsPending") = "0" And _modifyRight = False Then
            Dim textbox As TextBox = New TextBox
            textbox.Tag = New NamePlateTag()
            textbox.Tag.row = field_struct.row
            textbox.Tag.field = "data_value"
            textbox.Tag.upDateAble = False
            textbox.TabStop = False
            textbox.Name = field_struct.ancTypeCode
            ' Only the salmon required colour carries over. A light-cyan field shows in the
            ' default text box colour.
            If new_combobox.BackColor = Color.Salmon Then
                textbox.BackColor = new_combobox.BackColor
            End If
            textbox.Location = new_combobox.Location
            textbox.Size = new_combobox.Size
            ' The text comes from the combo after setupComboBox, not from field_struct.data_value,
            ' so the read-only view shows what the combo would have displayed.
            textbox.Text = new_combobox.Text
            textbox.ReadOnly = True
            addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, textbox, _belmemexAssetTypeHasDriveOption)

            dynamic_tab_page.Controls.Add(textbox)
        Else
            ' Handlers are attached only in editable mode and only for "num" or "chr" fields. A
            ' combo of any other data type is added without handlers. The combo style takes key
            ' and focus events because the user can type into it.
            If field_struct.dataBaseDataType = "num" Then
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxNum0_SelectedIndexChanged
                AddHandler new_combobox.KeyUp, AddressOf ComboBoxNum0_KeyUp
                AddHandler new_combobox.KeyPress, AddressOf ComboBoxNum0_KeyPress
                AddHandler new_combobox.LostFocus, AddressOf ComboBoxNum0_LostFocus
            ElseIf field_struct.dataBaseDataType = "chr" Then
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxChr0_SelectedIndexChanged
                AddHandler new_combobox.KeyUp, AddressOf ComboBoxChr0_KeyUp
                AddHandler new_combobox.KeyPress, AddressOf ComboBoxChr0_KeyPress
                AddHandler new_combobox.LostFocus, AddressOf ComboBoxChr0_LostFocus
            End If
            addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, new_combobox, _belmemexAssetTypeHasDriveOption)
            dynamic_tab_page.Controls.Add(new_combobox)
        End If

        dynamic_tab_page.Controls.Add(new_label)
        dynamic_tab_page.Controls.Add(new_eu_label)

    End Sub

    ''' <summary>
    ''' Same layout and colouring as AddFieldAsCombobox, but the combo is a DropDownList and
    ''' "dropdown" is passed to setupComboBox. The style is set before that call, and the combo only
    ''' takes SelectedIndexChanged because it cannot be typed into.
    ''' </summary>
    Private Sub AddFieldAsDropdownList(ByRef field_struct As FieldsStructure,
                                       ByRef dynamic_tab_page As TabPage,
                                       y_location As Integer)

        Dim new_label As New Label
        new_label.Location = New Point(10, y_location)
        new_label.Text = field_struct.name
        new_label.Size = New Size(185, 16)
        new_label.AutoSize = True
        new_label.Name = field_struct.ancTypeCode & "_label"


        Dim new_combobox As ComboBox = New ComboBox()
        new_combobox.DropDownStyle = ComboBoxStyle.DropDownList
        new_combobox.Location = New Point(new_label.Right + 10, y_location)
        new_combobox.Size = New Size(165, 16)
        new_combobox = setupComboBox(CInt(field_struct.belmemex_np_ref_id), new_combobox, "dropdown", field_struct.isRequired <> 0, field_struct.display_value, field_struct.dataBaseDataType)
        new_combobox.Name = field_struct.ancTypeCode
        new_combobox.Tag = New NamePlateTag()
        new_combobox.Tag.row = field_struct.row
        new_combobox.Tag.field = "data_value"
        new_combobox.BringToFront()

        Dim new_eu_label As New Label
        new_eu_label.Location = New Point(new_combobox.Right + 5, y_location)
        new_eu_label.Size = New Size(150, 16)
        new_eu_label.Text = field_struct.euType
        new_eu_label.Name = field_struct.ancTypeCode & "_eu_label"

        Select Case field_struct.isRequired
            Case 0
                new_combobox.Tag.required = False
            Case 1
                new_combobox.BackColor = Color.Salmon
                new_combobox.Tag.required = True
            Case 2
                new_combobox.BackColor = Color.LightCyan
                new_combobox.Tag.required = False
        End Select

        If Not field_struct.upDateAble Then
            new_combobox.TabStop = False
        End If
        new_combobox.Tag.upDateAble = field_struct.upDateAble

        ' Same read-only swap as the combo field: the text box takes the combo's Name, bounds and
        ' current text, and only the TextBox reaches the page.
        If GetAssetFieldValue("lc_IsPending") = "0" And _modifyRight = False Then
            Dim textbox As New TextBox
            textbox.Tag = New NamePlateTag()
            textbox.Tag.row = field_struct.row
            textbox.Tag.field = "data_value"
            textbox.Tag.upDateAble = False
            textbox.TabStop = False
            textbox.Name = field_struct.ancTypeCode
            If new_combobox.BackColor = Color.Salmon Then
                textbox.BackColor = new_combobox.BackColor
            End If
            textbox.Location = new_combobox.Location
            textbox.Size = new_combobox.Size
            textbox.Text = new_combobox.Text
            textbox.BringToFront()
            textbox.ReadOnly = True
            addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, textbox, _belmemexAssetTypeHasDriveOption)

            dynamic_tab_page.Controls.Add(textbox)
        Else
            ' The Num2 and Chr2 handlers are kept apart from the Num0 and Chr0 handlers used for
            ' editable combos.
            If field_struct.dataBaseDataType = "num" Then
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxNum2_SelectedIndexChanged
            ElseIf field_struct.dataBaseDataType = "chr" Then
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxChr2_SelectedIndexChanged
            End If


            addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, new_combobox, _belmemexAssetTypeHasDriveOption)

            dynamic_tab_page.Controls.Add(new_combobox)
        End If


        dynamic_tab_page.Controls.Add(new_label)
        dynamic_tab_page.Controls.Add(new_eu_label)

    End Sub

    ''' <summary>
    ''' Lays out a free-text field pre-filled with data_value. Unlike the list styles, isRequired 3
    ''' is handled here and gives a grey, read-only box whose tag still says required.
    ''' </summary>
    Private Sub AddFieldAsTextField(ByRef field_struct As FieldsStructure,
                                    ByRef dynamic_tab_page As TabPage,
                                    y_location As Integer)

        Dim num_label As New Label
        Dim num_textbox As New TextBox

        num_label.Location = New Point(10, y_location)
        num_label.Text = field_struct.name
        num_label.Size = New Size(185, 16)
        num_label.AutoSize = True
        num_label.Name = field_struct.ancTypeCode & "_label"

        num_textbox.Location = New Point(num_label.Right + 10, y_location)
        num_textbox.Text = field_struct.data_value
        num_textbox.Tag = New NamePlateTag()
        num_textbox.Tag.row = field_struct.row
        num_textbox.Tag.field = "data_value"
        num_textbox.Name = field_struct.ancTypeCode

        Select Case field_struct.isRequired
            Case 0
                num_textbox.Tag.required = False
            Case 1
                num_textbox.BackColor = Color.Salmon
                num_textbox.Tag.required = True
            Case 2
                num_textbox.BackColor = Color.LightCyan
                num_textbox.Tag.required = False
            Case 3
                num_textbox.BackColor = Color.LightGray
                num_textbox.ReadOnly = True
                num_textbox.Tag.required = True
        End Select

        ' The size must be set before eu_label is placed, because eu_label's x is taken from
        ' num_textbox.Right. With the default width the unit label would land in a different
        ' place.
        num_textbox.Size = New Size(165, 16)

        Dim eu_label As New Label
        eu_label.Location = New Point(num_textbox.Right + 5, y_location)
        eu_label.Size = New Size(150, 16)
        eu_label.Text = field_struct.euType
        eu_label.Name = field_struct.ancTypeCode & "_eu_label"

        dynamic_tab_page.Controls.Add(eu_label)

        ' In read-only mode no key or focus handlers are attached. In editable mode the handlers
        ' depend on the field's data type, and a non-updatable field is locked instead.
        If GetAssetFieldValue("lc_IsPending") = "0" And _modifyRight = False Then
            num_textbox.ReadOnly = True : num_textbox.TabStop = False
        Else
            ' add event handlers based on type
            If field_struct.upDateAble Then
                If field_struct.dataBaseDataType = "num" Then
                    AddHandler num_textbox.KeyPress, AddressOf TextBoxNumData_KeyPress
                    AddHandler num_textbox.LostFocus, AddressOf TextBoxNumData_LostFocus
                    AddHandler num_textbox.KeyUp, AddressOf TextBoxNumData_KeyUp
                ElseIf field_struct.dataBaseDataType = "chr" Then
                    AddHandler num_textbox.KeyPress, AddressOf TextBoxChrData_KeyPress
                    AddHandler num_textbox.LostFocus, AddressOf TextBoxChrData_LostFocus
                    AddHandler num_textbox.KeyUp, AddressOf TextBoxChrData_KeyUp
                End If
            Else
                num_textbox.ReadOnly = True
                num_textbox.TabStop = False
            End If
        End If

        addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, num_textbox, _belmemexAssetTypeHasDriveOption)
        ' upDateAble is copied onto the tag after the drive-dependent call, for every mode,
        ' including read-only.
        num_textbox.Tag.upDateAble = field_struct.upDateAble
        num_textbox.BringToFront()
        dynamic_tab_page.Controls.Add(num_textbox)

        ' Only when the source row has an an_type_code column and the asset's as_type_code matches
        ' is this text box kept in _osTB. If several fields match, the last one laid out wins. The
        ' asset table must have a row 0, because And evaluates both sides.
        If field_struct.row.Table.Columns.Contains("an_type_code") And _assetDS.Tables("asset").Rows(0)("as_type_code") = 737 Then
            If field_struct.row("an_type_code") = 123 Then
                _osTB = num_textbox
            End If
        End If

        dynamic_tab_page.Controls.Add(num_label)

    End Sub

    ''' <summary>
    ''' Group rows come from _assetDS when it already holds q_belmemex_groups. Otherwise they are
    ''' fetched through _pdo, and only that table is read from the fetched set; field rows always
    ''' come from _assetDS.
    ''' </summary>
    Private Sub initializeDynamicTabs()

        Dim namePlateReference As DataSet = New DataSet()
        If _assetDS.Tables.Contains("q_belmemex_groups") Then
            namePlateReference = _assetDS
        Else
            namePlateReference = _pdo.getBelmeMexGroupInfoList(GetAssetFieldValue("as_db_site"), GetAssetFieldValue("as_db_id"),
                                                            GetAssetFieldValue("as_type_code"), False)
        End If

        ' An empty filter with sort "np_ordering_seq asc" returns every group row in ascending
        ' order, so tabs are added left to right in that order.
        For Each row As DataRow In namePlateReference.Tables("q_belmemex_groups").Select("", "np_ordering_seq asc")
            Dim new_tab_page As New TabPage(row("group_name"))
            Dim fields_structured_list = setTabFieldDataOrder(CInt(row("group_id")), _assetDS)

            ' The y position resets per tab and grows by 30 before each field, so the first field
            ' sits at y=30, the second at 60 and the third at 90.
            Dim y_location As Integer = 0

            For Each field_struct In fields_structured_list
                y_location = y_location + 30


                ' list_style "0" gives a combo and "2" a drop-down list. Every other value,
                ' including "" from a null column, gives a text field.
                If field_struct.list_style = "0" Then ' combobox
                    AddFieldAsCombobox(field_struct, new_tab_page, y_location)
                ElseIf field_struct.list_style = "2" Then ' dropdown
                    AddFieldAsDropdownList(field_struct, new_tab_page, y_location)
                Else
                    AddFieldAsTextField(field_struct, new_tab_page, y_location)
                End If

            Next

            ' Runs after all fields are on the page because it repositions controls that the
            ' AddField methods created.
            moveFieldDriveInputControls(row("group_id"), new_tab_page)

            Me.Controls.Add(new_tab_page)
        Next

    End Sub

    ''' <summary>
    ''' Acts only for group "9" when _asTypeCodeVal is "509" or "738". It moves the label, input and
    ''' unit controls of fields 20, 21 and 12 down 75 pixels and puts a checkbox into the gap. The
    ''' checkbox's x and y come from the 20_label position before the move.
    ''' </summary>
    Private Sub moveFieldDriveInputControls(group_id As String, ByRef tab_page As TabPage)
        If group_id = "9" And (_asTypeCodeVal = "509" Or _asTypeCodeVal = "738") Then
            _fieldRegulatorConrols = New List(Of Control)
            Dim maxY As Integer = 0
            Dim regX As Integer = 0
            ' The checkbox starts checked unless a collected input is empty. If no input named
            ' "20" or "21" is found, it stays True.
            Dim controlsChecked As Boolean = True
            For Each c As Control In tab_page.Controls
                If c.Name IsNot Nothing Then
                    If c.Name = "20_label" Then
                        ' Read before the move below in the same pass, so a 20_label at Top 60
                        ' puts the checkbox at y 70 while the label itself moves to 135.
                        maxY = c.Top + 10
                        regX = c.Left
                    End If
                    If c.Name = "20_label" Or c.Name = "20" Or c.Name = "20_eu_label" Or
                   c.Name = "21_label" Or c.Name = "21" Or c.Name = "21_eu_label" Or
                   c.Name = "12_label" Or c.Name = "12" Or c.Name = "12_eu_label" Then
                        ' Only the inputs of fields 20 and 21 are tied to the checkbox. Field 12's
                        ' controls are moved but not collected, and the Contains test also
                        ' excludes the "_eu_label" controls.
                        If Not c.Name.Contains("_label") And (c.Name = "20" Or c.Name = "21") Then
                            _fieldRegulatorConrols.Add(c)
                            Try
                                If c.Text = "" Then
                                    controlsChecked = False
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                        c.Location = New Point(c.Left, c.Top + 75)
                    End If
                End If

            Next
            ' The border is added using the pre-move y before the checkbox exists.
            AddBorderControlsToTab(tab_page, maxY, True)
            _fieldRegulatorCB = New CheckBox()
            _fieldRegulatorCB.Text = MultiLang.Translate("Has Separate Field Regulator")
            _fieldRegulatorCB.Location = New Point(regX, maxY)
            _fieldRegulatorCB.Size = New Size(180, 16)
            _fieldRegulatorCB.Checked = controlsChecked
            _fieldRegulatorCB.Tag = New NamePlateTag()
            _fieldRegulatorCB.Tag.required = False
            AddHandler _fieldRegulatorCB.CheckedChanged, AddressOf fieldRegulatorCB_CheckedChanged
            ' Applied before the checkbox is added, so the collected inputs take their required,
            ' enabled and colour state right away. An unchecked start clears their text at once.
            updateFieldRegulatorRequiredControls()
            tab_page.Controls.Add(_fieldRegulatorCB)
        End If
    End Sub

    ''' <summary>
    ''' Toggling the checkbox reapplies the state to every collected control.
    ''' </summary>
    Private Sub fieldRegulatorCB_CheckedChanged(sender As Object, e As EventArgs)
        updateFieldRegulatorRequiredControls()
    End Sub
    ''' <summary>
    ''' Checked makes each collected control required, enabled and salmon. Unchecked makes it
    ''' optional, disabled and white and empties its text, so checking again does not bring the old
    ''' value back. An exception on one control is swallowed and the loop goes on with the rest.
    ''' </summary>
    Private Sub updateFieldRegulatorRequiredControls()
        For Each c As Control In _fieldRegulatorConrols
            Try
                c.Tag.required = _fieldRegulatorCB.Checked
                c.Enabled = _fieldRegulatorCB.Checked
                If _fieldRegulatorCB.Checked Then
                    c.BackColor = Color.Salmon
                Else
                    c.BackColor = Color.White
                    c.Text = ""
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Collects a group's numeric rows first, then its character rows, and orders the combined list
    ''' by ordering_seq. recordNum restarts at 1 for each table, so a num field and a chr field can
    ''' share a record number.
    ''' </summary>
    Private Function setTabFieldDataOrder(group_id As Integer, asset_dataset As DataSet) As List(Of FieldsStructure)
        Dim field_list As New List(Of FieldsStructure)

        ' group_id is compared as quoted text in the DataTable.Select filter.
        Dim num_sql_rows As DataRow() = asset_dataset.Tables("as_num_data").Select("group_id='" & group_id & "'")

        Dim count As Integer = 1

        For Each dr As DataRow In num_sql_rows
            field_list.Add(buildFieldStructureFromDataRow(count, dr, 0))
            count = count + 1
        Next

        count = 1

        num_sql_rows = asset_dataset.Tables("as_chr_data").Select("group_id='" & group_id & "'")

        For Each dr As DataRow In num_sql_rows
            field_list.Add(buildFieldStructureFromDataRow(count, dr, 1))
            count = count + 1
        Next

        ' List.Sort is not stable, so fields with equal ordering_seq, including several nulls
        ' mapped to 0, may appear in any relative order.
        field_list.Sort(Function(elementA, elementB) elementA.ordering_seq.CompareTo(elementB.ordering_seq))

        Return field_list
    End Function

    ''' <summary>
    ''' Maps one data row to a FieldsStructure. field_type 0 reads the type code from an_type_code
    ''' as "num", and any other value reads it from ac_type_code as "chr". Nullable text columns
    ''' become "" and a null ordering_seq becomes 0.
    ''' </summary>
    Private Function buildFieldStructureFromDataRow(record_number As Integer,
                                                    ByRef incoming_datarow As DataRow,
                                                    field_type As Integer) As FieldsStructure

        Dim fieldStruct As New FieldsStructure

        ' setting the type of data 0-num. 1-chr
        If field_type = 0 Then
            fieldStruct.dataBaseDataType = "num"
            fieldStruct.ancTypeCode = incoming_datarow("an_type_code")
        Else
            fieldStruct.dataBaseDataType = "chr"
            fieldStruct.ancTypeCode = incoming_datarow("ac_type_code")
        End If


        fieldStruct.group_id = incoming_datarow("group_id")
        ' Every field built here starts updatable. The locking branches in the AddField methods
        ' depend on this value.
        fieldStruct.upDateAble = True

        ' Read without a null check, unlike the columns below, so a null required value fails the
        ' assignment.
        fieldStruct.isRequired = incoming_datarow("required")


        fieldStruct.recordNum = record_number
        ' check if the field is drive dependent
        fieldStruct.isDriveDependent = False
        ' Only the text "1" makes a field drive dependent. A null or any other value leaves it
        ' False.
        If incoming_datarow("is_drive_enabled").ToString = "1" Then
            fieldStruct.isDriveDependent = True
        End If
        ' set the order of how the fields will be displayed in the tab
        If incoming_datarow("ordering_seq") Is DBNull.Value Then
            fieldStruct.ordering_seq = 0
        Else
            fieldStruct.ordering_seq = incoming_datarow("ordering_seq")
        End If

        If incoming_datarow("belmemex_point_name") Is DBNull.Value Then
            fieldStruct.name = ""
        Else
            fieldStruct.name = incoming_datarow("belmemex_point_name")
        End If

        If incoming_datarow("data_value") Is DBNull.Value Then
            fieldStruct.data_value = ""
        Else
            fieldStruct.data_value = incoming_datarow("data_value")
        End If


        If incoming_datarow("belmemex_np_ref_id") Is DBNull.Value Then
            fieldStruct.belmemex_np_ref_id = ""
        Else
            fieldStruct.belmemex_np_ref_id = incoming_datarow("belmemex_np_ref_id")
        End If

        If incoming_datarow("belmemex_eu_name_abbr") Is DBNull.Value Then
            fieldStruct.euType = ""
        Else
            fieldStruct.euType = incoming_datarow("belmemex_eu_name_abbr")
        End If


        If incoming_datarow("display_value") Is DBNull.Value Then
            fieldStruct.display_value = ""
        Else
            fieldStruct.display_value = incoming_datarow("display_value")
        End If


        If incoming_datarow("list_style") Is DBNull.Value Then
            fieldStruct.list_style = ""
        Else
            fieldStruct.list_style = incoming_datarow("list_style")
        End If

        ' The row is kept so each control's tag can point back to the exact DataRow it was built
        ' from.
        fieldStruct.row = incoming_datarow

        Return fieldStruct

    End Function

End Class
End Namespace
