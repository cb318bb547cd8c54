' Edits the stored settings of one test on one section through a fixed set of panels and controls.
' FormInitialize must run first: it hides every panel, takes the section and test type from the
' UI's active selection or from a tech summary object, shows the panels for that test type, then
' routes each matching numeric-data row by ts_nc_id into a label, combo box, text box or check
' box. While it runs, _inInitialize is True, so the change, LostFocus and KeyUp handlers return at
' once. After that, those handlers validate the user's input and write it into data_value of the
' single matching row in the shared DataSet. Voltage and low-limit edits are also remembered, so
' updateTestSetUpBasedOnForwarding can copy them to other tests of the same section.
Option Explicit On

Imports belmemex.util

''' <summary>
''' Dialog for the settings of one test on one section. Each control is loaded from, and written
''' back to, its own row in the shared test setup DataSet. Which rows are used is fixed by
''' _belmemexAsSectId, _testTypeId and a ts_nc_id per control.
''' </summary>
Public Class FormTestSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Section id. It appears in every row filter the form builds, both when loading and when
    ''' writing back.
    ''' </summary>
    Dim _belmemexAsSectId As Integer
    ''' <summary>
    ''' Test type used by the write-back handlers and SetSelectedChargeTime. FormInitialize sets it
    ''' to the same value as _actualTestTypeID.
    ''' </summary>
    Dim _testTypeId As Integer
    ''' <summary>
    ''' Test type that chooses the visible panels and filters the rows loaded in FormInitialize.
    ''' </summary>
    Dim _actualTestTypeID As Integer
    ''' <summary>
    ''' Guard flag: True while code, not the user, changes control values. Every handler guarded by
    ''' it exits early, so filling or restoring controls never writes back into the DataSet.
    ''' </summary>
    Dim _inInitialize As Boolean
    ''' <summary>
    ''' The caller's DataSet object itself, not a copy, so every handler's write is visible to the
    ''' caller.
    ''' </summary>
    Dim _testSetupDS As DataSet
    ''' <summary>
    ''' Late-bound charging helper from the UI. The KeyPress handlers use its
    ''' TextBox_ComboBox_NumbersOnly to filter keystrokes.
    ''' </summary>
    Dim _chartingObj As Object
    ''' <summary>
    ''' Set together with _voltageValue when the user changes the voltage row.
    ''' updateTestSetUpBasedOnForwarding reads both to decide whether to offer copying.
    ''' </summary>
    Dim _voltageChanged As Boolean
    ''' <summary>
    ''' Set together with _lowLimitValue by either low-limit handler (LostFocus or Enter) when the
    ''' stored value actually changes.
    ''' </summary>
    Dim _lowLimitChanged As Boolean
    Dim _voltageValue As String
    Dim _lowLimitValue As String
    ''' <summary>
    ''' Late-bound UI object. Active selection, system preferences and agent preferences are all
    ''' read through it at run time.
    ''' </summary>
    Dim _uiRef As Object

    ''' <summary>
    ''' Shows a fixed message box. No Handles clause is attached here.
    ''' </summary>
    Private Sub ButtonTest_Click(sender As Object, e As EventArgs)
        MsgBox("MCE Test")
    End Sub

    ''' <summary>
    ''' Entry point; call it before showing the form. The order matters: the flag is raised first,
    ''' panels are reset, ids are chosen, panels are shown, and only then are the rows loaded, so no
    ''' handler fires against half-set ids.
    ''' </summary>
    Sub FormInitialize(ByRef ui_ref As Object, ByRef test_setup_dataset As DataSet, Optional ByRef tech_summary_object As Object = Nothing)
        _uiRef = ui_ref
        ' Fetched before the guard flag is raised. The KeyPress handlers depend on it later.
        _chartingObj = ui_ref.getComponentRef("Charting")
        ' Must be True before HidePanels and the control fills. Clearing combo items and setting
        ' SelectedIndex raise SelectedIndexChanged, and the handlers must ignore those events.
        _inInitialize = True
        _testSetupDS = test_setup_dataset
        _voltageChanged = False
        _lowLimitChanged = False

        HidePanels()

        ' Without a tech summary object, the section, test type and section name all come from the
        ' UI's active selection. Otherwise they come from the summary object, read late-bound.
        If tech_summary_object Is Nothing Then
            _belmemexAsSectId = ui_ref.activeSelection.test.belmemex_as_sect_id
            _testTypeId = ui_ref.activeSelection.test.test_type_id
            _actualTestTypeID = ui_ref.activeSelection.test.test_type_id
            Label5.Text = MultiLang.TranslateFormat("{0} Circuit", ui_ref.activeSelection.test.belmemex_as_sect_name)
        Else
            _belmemexAsSectId = tech_summary_object.belmemex_as_sect_id
            _testTypeId = tech_summary_object.test_type_id
            _actualTestTypeID = tech_summary_object.test_type_id
            Label5.Text = MultiLang.TranslateFormat("{0} Circuit", tech_summary_object.belmemex_as_sect_name)
        End If

        ' Only panels listed for the test type become visible. Type 4 and any type not listed show
        ' none, though their rows are still loaded into the hidden controls below.
        Select Case _actualTestTypeID
            Case 1
                PanelSpan.Visible = True
            Case 2
                PanelResToGnd.Visible = True
                PanelVolt.Visible = True
                PanelLowLim.Visible = True
            Case 4
            Case 5, 6, 7, 8, 17
                PanelResToGnd.Visible = True
                ' Type 17 shares this group's panels except the charge-time panel.
                If _actualTestTypeID <> 17 Then
                    PanelChargeTime.Visible = True
                End If
                PanelMotorTemp.Visible = True
                PanelVolt.Visible = True
                PanelLowLim.Visible = True
                ' Sections 7 and 23 never get the test-frequency panel in this group.
                If _belmemexAsSectId <> 7 And _belmemexAsSectId <> 23 Then PanelTestFreq.Visible = True
                ' The RTG check box is visible only for types 5 and 7, but its checked state is
                ' still loaded from preferences for every type in this group.
                If _actualTestTypeID = 5 Or _actualTestTypeID = 7 Then
                    cboxPerformRTG.Visible = True

                Else
                    cboxPerformRTG.Visible = False
                End If
                ' Setting Checked here can raise cboxPerformRTG_CheckedChanged. That handler is
                ' not guarded by _inInitialize, so it saves the preference and enables or disables
                ' the charge-time controls during initialization.
                SetPerformRtgToUserPreference()

            Case 9
                PanelResToGnd.Visible = True
                PanelLowLim.Visible = True
        End Select

        Dim i, yAxis, max_length As Integer
        Dim value As Single
        Dim label_name, units As String
        Dim decimalPoint As Byte
        Dim cbo_type As Integer
        Dim ts_list_id As Integer
        Dim ts_nc_id As Integer
        Dim foundRows() As DataRow

        '----- Updating Setting Control -------------
        foundRows = test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "' and test_type_id = '" & _actualTestTypeID & "'")
        ' Each row found for this section and test type describes one setting. The filter quotes
        ' the ids, and DataTable.Select converts them to the column types when comparing.
        max_length = foundRows.Length
        yAxis = 0
        For i = 0 To max_length - 1
            ' data_value arrives as a Single and is passed on as text. For example, 12.346 with
            ' decimal_point 2 is rounded to 12.35 before display. A decimal_point of 0 skips
            ' rounding, so fractions are kept.
            value = foundRows(i)("data_value")
            label_name = foundRows(i)("ts_point_name")
            decimalPoint = foundRows(i)("decimal_point")
            If decimalPoint > 0 Then
                value = Math.Round(value, decimalPoint)
            End If
            ' A null list_style becomes -1. The update methods read -1 as "keep the combo box's
            ' current DropDownStyle".
            If Not foundRows(i)("list_style") Is DBNull.Value Then
                cbo_type = foundRows(i)("list_style")
            Else
                cbo_type = -1
            End If
            units = foundRows(i)("eu_name")
            ts_list_id = foundRows(i)("ts_list_id")
            ts_nc_id = foundRows(i)("ts_nc_id")

            Dim found_rows_cbo() As DataRow
            ' Candidate list entries for this setting, linked by ts_list_id. Only the combo-box
            ' targets use them.
            found_rows_cbo = test_setup_dataset.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '" & ts_list_id & "'")

            ' The Single value turns into a string with the current culture here. The combo
            ' matching and the check-box "1"/"2" test both compare against that text.
            UpdateSettingsByCaseStatement(found_rows_cbo, value, label_name, cbo_type, units, ts_nc_id)
        Next
        '----- End Updating Setting Control ---------

        _inInitialize = False

        ' Set after the loop so the load cannot overwrite this caption.
        Label2.Text = MultiLang.Translate("Resistance to Ground")

    End Sub

    ''' <summary>
    ''' Accepts every state of the form; it performs no check.
    ''' </summary>
    Public Function isTestValid() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Brings the form back to a blank state before each load. Every panel is hidden, the combo
    ''' boxes are emptied and the numeric text boxes are set to -1.
    ''' </summary>
    Private Sub HidePanels()
        PanelResToGnd.Visible = False
        PanelLowLim.Visible = False
        ' The Integer -1 is converted to the text "-1". Any text box that no row fills keeps this
        ' value.
        TextBox1.Text = -1
        ' Row ts_nc_id 11 can later replace this caption, because UpdateSettingsByCaseStatement
        ' passes CheckBox1 as its name label too.
        CheckBox1.Text = MultiLang.Translate("Low Limit Shut-Off")
        PanelVolt.Visible = False
        cboVolt.Items.Clear()
        PanelChargeTime.Visible = False
        cboSec.Items.Clear()
        PanelMotorTemp.Visible = False
        txtCT.Text = -1
        PanelTestFreq.Visible = False
        cboFreq.Items.Clear()
        PanelSpan.Visible = False
        TextBox2.Text = -1
        PanelCarrierFreq.Visible = False
        cboCarFreq.Items.Clear()
    End Sub

    ''' <summary>
    ''' Routing table from ts_nc_id to controls. 11 goes to CheckBox1, 14 to TextBox1, 15 to
    ''' cboVolt, 16 to txtCT, 17 to cboSec through the charge-time path, 18 to cboFreq and 20 to
    ''' TextBox2. Id 19 and unknown ids update nothing.
    ''' </summary>
    Private Sub UpdateSettingsByCaseStatement(found_rows() As DataRow, default_val As String, label_name As String, cbo_type As Integer, units_val As String, ts_nc_id As Integer)
        Select Case ts_nc_id
            Case 11
                ' CheckBox1 is passed as both name label and check box, so its caption becomes the
                ' point name and its Checked state comes from the value.
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, CheckBox1, Nothing, Nothing, CheckBox1, Nothing, Nothing)
            Case 14
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, Nothing, Nothing, TextBox1, Nothing, Label3, units_val)
            Case 15
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, Label7, cboVolt, Nothing, Nothing, Label12, units_val)
            Case 16
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, Label8, Nothing, txtCT, Nothing, Label11, units_val)
            Case 17
                ' Charge time has its own path so both the stored value and the offered list can
                ' be capped at 60.
                UpdateTestSettingsForChargeTime(found_rows, label_name, cbo_type, default_val, lblChargeTime, cboSec, Nothing, Nothing, lblChargeTimeSeconds, units_val)
            Case 18
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, Label4, cboFreq, Nothing, Nothing, Label1, units_val)
            Case 19
            Case 20
                UpdateTestSettings(found_rows, label_name, cbo_type, default_val, Label6, Nothing, TextBox2, Nothing, Label16, units_val)
        End Select
    End Sub

    ''' <summary>
    ''' Same as UpdateTestSettings for a combo box, except values over 60 are dropped from the list.
    ''' A stored value over 60 is lowered to 60 in the DataSet.
    ''' </summary>
    Private Sub UpdateTestSettingsForChargeTime(found_rows() As DataRow, label_name As String, cbo_type As Integer, _
                                                default_val As String, Optional name_label As Control = Nothing, _
                                                Optional cbo_box As ComboBox = Nothing, _
                                                Optional txt_box As TextBox = Nothing, Optional chk_box As _
                                                CheckBox = Nothing, Optional unit_label As Control = Nothing, _
                                                Optional units_val As String = Nothing)

        ' Parsed with the current culture, matching how FormInitialize formatted the Single.
        ' Assigning to Integer rounds half to even, so "12.5" becomes 12.
        Dim charge_time_val As Integer = Single.Parse(default_val)
        ' For example, a stored 120 becomes 60 and is written back to the ts_nc_id 17 row, so the
        ' DataSet holds a value the capped list can show.
        If (charge_time_val > 60) Then
            charge_time_val = 60
            SetSelectedChargeTime(charge_time_val)
        End If

        If Not name_label Is Nothing Then
            name_label.Text = label_name
        End If
        If Not unit_label Is Nothing Then
            unit_label.Text = units_val
        End If
        If Not cbo_box Is Nothing Then
            If cbo_type <> -1 Then
                ' The integer style is cast straight to ComboBoxStyle. -1 keeps the designer's
                ' style.
                cbo_box.DropDownStyle = cbo_type
            Else
            End If

            ' Clearing first keeps repeated initialization from piling up duplicate entries.
            cbo_box.Items.Clear() 'Should be taken into account in new preferences. Useful when training.

            ' Add results to combobox
            cbo_box.DisplayMember = "Text"
            ' Stays 0 when no entry matches, so the first list entry is selected.
            Dim selected_charge_time_index As Integer = 0
            ' Each entry is a ComboBox used as a holder. Its Text is shown through DisplayMember
            ' "Text", and its Tag carries the source list row.
            For j = 0 To found_rows.Length - 1
                Dim valueCharge As Single = found_rows(j)("ts_list_value")
                ' Limit the list to max 60 seconds
                If (valueCharge <= 60) Then
                    Dim cboi As ComboBox = New ComboBox
                    cboi.Text = found_rows(j)("ts_list_value")
                    cboi.Tag = found_rows(j)
                    cbo_box.Items.Add(cboi)

                    'Selecting the charge time mapped from preferences.
                    If charge_time_val = valueCharge Then
                        ' Records the position of the row whose value equals the stored charge
                        ' time.
                        selected_charge_time_index = j
                    End If


                End If
            Next

            ' Raises SelectedIndexChanged, which the guard ignores during FormInitialize. It needs
            ' at least one list value of 60 or less, because index 0 does not exist in an empty
            ' list.
            cbo_box.SelectedIndex = selected_charge_time_index

        End If
    End Sub

    ''' <summary>
    ''' Writes a charge time into the ts_nc_id 17 row for this section and _testTypeId. It assumes
    ''' that row exists; foundDefaults(0) fails when the filter matches nothing.
    ''' </summary>
    Private Sub SetSelectedChargeTime(charge_time As Single)
        Dim foundDefaults() As DataRow
        foundDefaults = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                                    & "' and test_type_id = '" & _testTypeId & "" _
                                                                                    & "' and ts_nc_id ='17'")

        ' The value is assigned only when it differs from the current data_value.
        If charge_time <> foundDefaults(0)("data_value") Then
            foundDefaults(0)("data_value") = charge_time
        End If
    End Sub


    ''' <summary>
    ''' Fills one setting from its row. Only the first non-null target among combo box, text box and
    ''' check box receives the value; labels are filled independently.
    ''' </summary>
    Private Sub UpdateTestSettings(found_rows() As DataRow, label_name As String, cbo_type As Integer, default_val As String, Optional name_label As Control = Nothing, Optional cbo_box As ComboBox = Nothing, Optional txt_box As TextBox = Nothing, Optional chk_box As CheckBox = Nothing, Optional unit_label As Control = Nothing, Optional units_val As String = Nothing)
        If Not name_label Is Nothing Then
            name_label.Text = label_name
        End If
        If Not unit_label Is Nothing Then
            ' For "Motor Temp", the unit label follows the system temperature display preference
            ' instead of the row's eu_name. Only the Fahrenheit mode shows °F; every other value
            ' shows °C.
            If label_name = "Motor Temp" Then
                Dim temp_unit As String = "0"
                ' The preference value is truncated with Int, then converted with CInt, before it
                ' is compared with the enum members.
                Select Case CInt(Int(_uiRef.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                    Case FN.SpecialTempModeEnum.SpecialTempDefault
                        temp_unit = "°C"
                    Case FN.SpecialTempModeEnum.SpecialTempF
                        temp_unit = "°F"
                    Case Else
                        temp_unit = "°C"
                End Select
                unit_label.Text = temp_unit
            Else
                unit_label.Text = units_val
            End If

        End If

        If Not cbo_box Is Nothing Then
            If cbo_type <> -1 Then
                cbo_box.DropDownStyle = cbo_type
            Else
            End If
            ' Emptied before refilling so repeated loads don't duplicate entries.
            cbo_box.Items.Clear() 'Should be taken into account in new preferences. Useful when training.

            ' Add results to combobox
            cbo_box.DisplayMember = "Text"
            ' Stays 0 when default_val matches no list value, so the first entry is shown.
            Dim selectboxindex As Integer = 0
            For j = 0 To found_rows.Length - 1
                Dim cboi As ComboBox = New ComboBox
                cboi.Text = found_rows(j)("ts_list_value")
                cboi.Tag = found_rows(j)
                cbo_box.Items.Add(cboi)

                If default_val = found_rows(j)("ts_list_value") Then
                    selectboxindex = j
                End If
            Next

            ' Raises SelectedIndexChanged, which the guard skips while loading. An empty list
            ' makes index 0 invalid.
            cbo_box.SelectedIndex = selectboxindex

        ElseIf Not txt_box Is Nothing Then
            ' The stored temperature is shown as is, except in Fahrenheit mode, where it is passed
            ' through General.ConvertCelsiusToFahrenheit first.
            If label_name = "Motor Temp" Then
                Dim temp_unit As String = "0"
                Select Case CInt(Int(_uiRef.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                    Case FN.SpecialTempModeEnum.SpecialTempDefault
                        temp_unit = default_val
                    Case FN.SpecialTempModeEnum.SpecialTempF
                        temp_unit = General.ConvertCelsiusToFahrenheit(Convert.ToDouble(default_val)).ToString
                    Case Else
                        temp_unit = default_val
                End Select
                txt_box.Text = temp_unit
            Else
                txt_box.Text = default_val
            End If

        ElseIf Not chk_box Is Nothing Then
            ' "1" checks the box, "2" unchecks it, and any other value leaves it unchanged.
            ' CheckBox1_CheckedChanged writes back the same two codes.
            If default_val = "1" Then
                chk_box.Checked = True
            ElseIf default_val = "2" Then
                chk_box.Checked = False
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one row of label, combo box and unit label at vertical position height_val inside
    ''' PanelMain. With the 150-pixel widths and 10-pixel gaps, the combo box starts at x = 190 and
    ''' the unit label at x = 350.
    ''' </summary>
    Private Sub AddTestSettings(found_rows() As DataRow, default_val As String, label_name As String, cbo_type As Integer, height_val As Integer, units_val As String)

        Dim lbl As Label = New Label
        Dim cbo As ComboBox = New ComboBox
        Dim lbl_units As Label = New Label

        lbl.Text = label_name
        lbl.Location = New System.Drawing.Point(30, height_val)
        lbl.Size = New System.Drawing.Size(150, 16)

        cbo.Location = New System.Drawing.Point(lbl.Right + 10, height_val)
        cbo.Size = New System.Drawing.Size(150, 16)
        ' Unlike the update methods, there is no -1 check here, so cbo_type must be a valid
        ' ComboBoxStyle value.
        cbo.DropDownStyle = cbo_type
        Dim selectboxindex As Integer = 0
        For j = 0 To found_rows.Length - 1
            ' Entries are the raw list values, not holder ComboBoxes, and they carry no Tag row.
            cbo.Items.Add(found_rows(j)("ts_list_value"))

            If default_val = found_rows(j)("ts_list_value") Then
                selectboxindex = j
            End If
        Next

        cbo.SelectedIndex = selectboxindex

        lbl_units.Text = units_val
        lbl_units.Location = New System.Drawing.Point(cbo.Right + 10, height_val)
        lbl_units.Size = New System.Drawing.Size(150, 16)

        Me.PanelMain.Controls.Add(lbl)
        Me.PanelMain.Controls.Add(cbo)
        Me.PanelMain.Controls.Add(lbl_units)

    End Sub

    Private Sub txtTestLocation_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The getter converts the combo box text to Integer implicitly, so empty or non-numeric text
    ''' throws InvalidCastException. The setter writes the number back as text.
    ''' </summary>
    Property voltage() As Integer
        Get
            Return cboVolt.Text
        End Get
        Set(value As Integer)
            cboVolt.Text = value
        End Set
    End Property

    Property TestFreq() As Integer
        Get
            Return cboFreq.Text
        End Get
        Set(value As Integer)
            cboFreq.Text = value
        End Set
    End Property

    Property ChargeTime() As Integer
        Get
            Return cboSec.Text
        End Get
        Set(value As Integer)
            cboSec.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text of the entry just before the selected one. For example, with index 2
    ''' selected, it returns item 1's value. The selected index must be at least 1; at 0 or -1,
    ''' Items is read at a negative index.
    ''' </summary>
    ReadOnly Property GetLowerChargeTime() As Integer
        Get
            Dim selectIndex As Integer = cboSec.SelectedIndex
            Dim lowerTime As Integer = CType(cboSec.Items(selectIndex - 1), ComboBox).Text
            Return lowerTime
        End Get

    End Property

    ''' <summary>
    ''' Implicit Single conversion of the box text. Input that the form accepted earlier, but not
    ''' the setting, still passes through here.
    ''' </summary>
    Property Temperature() As Single
        Get
            Return txtCT.Text
        End Get
        Set(value As Single)
            txtCT.Text = value
        End Set
    End Property

    Property LowLimitResis() As Single

        Get
            Return TextBox1.Text
        End Get
        Set(value As Single)
            TextBox1.Text = value
        End Set
    End Property

    Property LowLimitEnabled() As Boolean
        Get
            Return CheckBox1.Checked
        End Get
        Set(value As Boolean)
            CheckBox1.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out an independent copy, so callers cannot change the form's rows through
    ''' it. The setter swaps the reference without reloading any controls.
    ''' </summary>
    Property test_setup() As DataSet
        Get
            ' Always return a copy of the data, not a reference
            If _testSetupDS Is Nothing Then
                Return Nothing
            Else
                Return _testSetupDS.Copy
            End If
        End Get
        Set(ByVal value As DataSet)
            _testSetupDS = value
        End Set

    End Property

    Property LineFreq() As Integer
        Get
            Return cboCarFreq.Text
        End Get
        Set(value As Integer)
            cboCarFreq.Text = value
        End Set
    End Property

    Property Span() As Integer
        Get
            Return TextBox2.Text
        End Get
        Set(value As Integer)
            TextBox2.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Writes carrier frequency into the ts_nc_id 19 row. The text is normalised through
    ''' MultiLang.ParseNumberToInvariantCulture first and is stored only when it differs.
    ''' </summary>
    Private Sub cboCarFreq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCarFreq.SelectedIndexChanged
        If _inInitialize Then Exit Sub

        Dim new_val As String
        new_val = MultiLang.ParseNumberToInvariantCulture(cboCarFreq.Text)

        Dim foundRows() As DataRow
        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id ='19'")

        ' Assumes exactly one matching row exists; an empty result makes foundRows(0) fail.
        If new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If _inInitialize Then Exit Sub

        Dim new_val As String
        Dim checkbox_check_val As Boolean
        checkbox_check_val = CheckBox1.Checked

        ' Checked is stored as "1" and unchecked as "2", the codes UpdateTestSettings reads back.
        If checkbox_check_val = True Then
            new_val = "1"
        Else
            new_val = "2"
        End If

        Dim foundRows() As DataRow
        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id ='11'")

        If new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
        End If

    End Sub

    ''' <summary>
    ''' Writes voltage into the ts_nc_id 15 row. It also records the change for
    ''' updateTestSetUpBasedOnForwarding.
    ''' </summary>
    Private Sub cboVolt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVolt.SelectedIndexChanged
        If _inInitialize Then Exit Sub

        Dim new_val As String
        new_val = MultiLang.ParseNumberToInvariantCulture(cboVolt.Text)

        Dim foundRows() As DataRow
        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='15'")

        If new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
            ' Marked only on a real change. Reselecting the same value leaves forwarding
            ' untouched.
            _voltageChanged = True
            _voltageValue = new_val
        End If

    End Sub

    ''' <summary>
    ''' Charge time is written through SetSelectedChargeTime, so the user's choice and the load-time
    ''' 60-second cap share one row lookup.
    ''' </summary>
    Private Sub cboSec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSec.SelectedIndexChanged
        If _inInitialize Then Exit Sub

        Dim new_val As Single = MultiLang.ParseNumberToInvariantCulture(cboSec.Text)
        SetSelectedChargeTime(new_val)
    End Sub

    ''' <summary>
    ''' Test frequency is stored as the raw combo text, without the invariant-culture conversion
    ''' used for voltage.
    ''' </summary>
    Private Sub cboFreq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFreq.SelectedIndexChanged
        If _inInitialize Then Exit Sub

        Dim new_val As String
        new_val = cboFreq.Text

        Dim foundRows() As DataRow
        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id ='18'")

        If new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
        End If
    End Sub

    ''' <summary>
    ''' Validates the temperature when the box loses focus. Unparsable text or a value outside
    ''' min_value..max_value (bounds included) shows a message and restores the stored data_value;
    ''' otherwise the row is updated.
    ''' </summary>
    Private Sub txtCT_LostFocus(sender As Object, e As EventArgs) Handles txtCT.LostFocus
        If _inInitialize Then Exit Sub

        Dim foundRows() As DataRow

        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='16'")

        Dim new_val, min_value, max_value As Single

        min_value = foundRows(0)("min_value")
        max_value = foundRows(0)("max_value")
        Try
            new_val = (MultiLang.ParseNumberToInvariantCulture(txtCT.Text))
        Catch ex As Exception
            MsgBox(MultiLang.Translate("Please enter a valid number for temperature."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))

            ' Raised around the restore so the programmatic text change is ignored by the guarded
            ' handlers.
            _inInitialize = True
            txtCT.Text = foundRows(0)("data_value")
            _inInitialize = False
            Exit Sub
        End Try

        ' For example, with min 0 and max 150, an entry of 151 is rejected and 150 is stored.
        If new_val < min_value Or new_val > max_value Then
            MsgBox(MultiLang.Translate("Temperature value out of range."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))
            _inInitialize = True
            txtCT.Text = foundRows(0)("data_value")
            _inInitialize = False
        ElseIf new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
        End If

    End Sub

    ''' <summary>
    ''' Same validation as txtCT for the low limit (ts_nc_id 14). An accepted change is also
    ''' recorded for forwarding.
    ''' </summary>
    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        If _inInitialize Then Exit Sub

        Dim foundRows() As DataRow

        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='14'")

        Dim new_val, min_value, max_value As Single

        min_value = foundRows(0)("min_value")
        max_value = foundRows(0)("max_value")
        Try
            new_val = (MultiLang.ParseNumberToInvariantCulture(TextBox1.Text))
        Catch ex As Exception
            MsgBox(MultiLang.Translate("Please enter a valid number for low limit shut-off."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))

            _inInitialize = True
            TextBox1.Text = foundRows(0)("data_value")
            _inInitialize = False
            Exit Sub
        End Try

        If new_val < min_value Or new_val > max_value Then
            MsgBox(MultiLang.Translate("Low limit shut-off value out of range."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))
            _inInitialize = True
            TextBox1.Text = foundRows(0)("data_value")
            _inInitialize = False
        ElseIf new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
            _lowLimitChanged = True
            _lowLimitValue = new_val
        End If

    End Sub

    ''' <summary>
    ''' Span (ts_nc_id 20) is validated in Integer, so the parsed input is rounded half to even
    ''' before the range check. For example, 12.5 becomes 12.
    ''' </summary>
    Private Sub TextBox2_LostFocus(sender As Object, e As EventArgs) Handles TextBox2.LostFocus
        If _inInitialize Then Exit Sub

        Dim foundRows() As DataRow

        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='20'")

        Dim new_val, min_value, max_value As Integer

        min_value = foundRows(0)("min_value")
        max_value = foundRows(0)("max_value")
        Try
            new_val = (MultiLang.ParseNumberToInvariantCulture(TextBox2.Text))
        Catch ex As Exception
            MsgBox(MultiLang.Translate("Please enter a valid number for span."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))

            _inInitialize = True
            TextBox2.Text = foundRows(0)("data_value")
            _inInitialize = False
            Exit Sub
        End Try

        If new_val < min_value Or new_val > max_value Then
            MsgBox(MultiLang.Translate("Span value out of range."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))
            _inInitialize = True
            TextBox2.Text = foundRows(0)("data_value")
            _inInitialize = False
        ElseIf new_val <> foundRows(0)("data_value") Then
            foundRows(0)("data_value") = new_val
        End If
    End Sub

    ''' <summary>
    ''' On Enter, the text is checked by UserInputGeneral.CheckTemperatureFromUserInput and the box
    ''' is refilled with the returned value. This handler does not write the row; txtCT_LostFocus
    ''' does.
    ''' </summary>
    Private Sub txtCT_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCT.KeyUp
        If _inInitialize Then Exit Sub

        If e.KeyCode = Keys.Enter Then
            Dim new_val As Single
            Dim error_msg As String = Nothing
            new_val = UserInputGeneral.CheckTemperatureFromUserInput(txtCT.Text, error_msg, _testSetupDS, 1, 17)
            If Not error_msg Is Nothing Then
                ' Raised before the message box opens, so a LostFocus caused by the dialog taking
                ' focus returns early instead of validating a second time.
                _inInitialize = True
                MessageBox.Show(error_msg, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _inInitialize = False
            End If

            txtCT.Text = new_val.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Enter-key twin of TextBox1_LostFocus. The flag is raised before the message box so the focus
    ''' change it causes does not run LostFocus validation too.
    ''' </summary>
    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        If _inInitialize Then Exit Sub

        If e.KeyCode = Keys.Enter Then
            Dim foundRows() As DataRow

            ' Look for the matching record from the asset query
            foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                                  & "' and test_type_id = '" & _testTypeId & "" _
                                                                                  & "' and ts_nc_id ='14'")

            Dim new_val, min_value, max_value As Single

            min_value = foundRows(0)("min_value")
            max_value = foundRows(0)("max_value")
            Try
                new_val = (MultiLang.ParseNumberToInvariantCulture(TextBox1.Text))
            Catch ex As Exception
                _inInitialize = True
                MsgBox(MultiLang.Translate("Please enter a valid number for low limit shut-off."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))
                TextBox1.Text = foundRows(0)("data_value")
                _inInitialize = False
                Exit Sub
            End Try

            If new_val < min_value Or new_val > max_value Then
                _inInitialize = True
                MsgBox(MultiLang.Translate("Low limit shut-off value out of range."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))
                TextBox1.Text = foundRows(0)("data_value")
                _inInitialize = False
            ElseIf new_val <> foundRows(0)("data_value") Then
                foundRows(0)("data_value") = new_val
                _lowLimitChanged = True
                _lowLimitValue = new_val
            End If

        End If

    End Sub

    ''' <summary>
    ''' Enter-key twin of TextBox2_LostFocus, with the same Integer rounding and inclusive range
    ''' check.
    ''' </summary>
    Private Sub TextBox2_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyUp
        If _inInitialize Then Exit Sub

        If e.KeyCode = Keys.Enter Then
            Dim foundRows() As DataRow

            ' Look for the matching record from the asset query
            foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                                  & "' and test_type_id = '" & _testTypeId & "" _
                                                                                  & "' and ts_nc_id ='20'")

            Dim new_val, min_value, max_value As Integer

            min_value = foundRows(0)("min_value")
            max_value = foundRows(0)("max_value")
            Try
                new_val = (MultiLang.ParseNumberToInvariantCulture(TextBox2.Text))
            Catch ex As Exception
                _inInitialize = True
                MsgBox(MultiLang.Translate("Please enter a valid number for span."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))

                TextBox2.Text = foundRows(0)("data_value")
                _inInitialize = False
                Exit Sub
            End Try

            ' A value outside the inclusive range shows a message and restores the stored
            ' data_value; otherwise the row is written only when the value differs.
            If new_val < min_value Or new_val > max_value Then
                _inInitialize = True
                MsgBox(MultiLang.Translate("Span value out of range."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Selection"))


                TextBox2.Text = foundRows(0)("data_value")
                _inInitialize = False
            ElseIf new_val <> foundRows(0)("data_value") Then
                foundRows(0)("data_value") = new_val
            End If

        End If

    End Sub

    ''' <summary>
    ''' Filters each keystroke through the charging helper, using the decimal places stored on the
    ''' ts_nc_id 14 row. Setting e.Handled to True drops the character.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim foundRows() As DataRow
        Dim decimal_point As Integer


        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='14'")

        ' Read on every key press, so a changed decimal_point in the DataSet takes effect
        ' immediately.
        decimal_point = foundRows(0)("decimal_point")

        ' Check for numerical only input adjust decimal point place
        e.Handled = Not _chartingObj.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decimal_point)
    End Sub

    ''' <summary>
    ''' Same keystroke filter for span, using the decimal places of the ts_nc_id 20 row.
    ''' </summary>
    Private Sub TextBox2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim foundRows() As DataRow
        Dim decimal_point As Integer


        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='20'")

        decimal_point = foundRows(0)("decimal_point")

        ' Check for numerical only input adjust decimal point place
        e.Handled = Not _chartingObj.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decimal_point)
    End Sub

    ''' <summary>
    ''' Temperature filter. It passes an extra True to the helper, which the other two boxes do not.
    ''' </summary>
    Private Sub txtCT_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtCT.KeyPress
        Dim foundRows() As DataRow
        Dim decimal_point As Integer

        ' Look for the matching record from the asset query
        foundRows = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAsSectId & "" _
                                                                              & "' and test_type_id = '" & _testTypeId & "" _
                                                                              & "' and ts_nc_id ='16'")
        decimal_point = foundRows(0)("decimal_point")

        ' Check for numerical only input adjust decimal point place
        e.Handled = Not _chartingObj.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decimal_point, True)

    End Sub

    ''' <summary>
    ''' Offers to copy the changed voltage, low limit or test location to every test of this section
    ''' with belmemex_tech_class_id 1, across all test types. It returns without asking when nothing
    ''' changed. Answering No leaves the current test's edits in place.
    ''' </summary>
    Sub updateTestSetUpBasedOnForwarding(Optional ByVal test_loc_changed As Boolean = False, Optional test_loc_index As Integer = -1)
        ' Returns without asking when none of the three change markers is set.
        If Not _voltageChanged And Not _lowLimitChanged And Not test_loc_changed Then
            Return
        End If
        Dim dr As DialogResult = MessageBox.Show(MultiLang.Translate("Use these test settings for all MCE tests?"), MultiLang.Translate("Test Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr = System.Windows.Forms.DialogResult.Yes Then
            If _voltageChanged = True Then
                ' This filter has no test_type_id, so every test type's voltage row for this
                ' section with tech class 1 receives the same value string.
                Dim foundRows() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='15' and belmemex_as_sect_id=" & _belmemexAsSectId & " and belmemex_tech_class_id=1")
                Dim dr2 As DataRow
                For Each dr2 In foundRows
                    dr2("data_value") = _voltageValue
                Next
            End If
            If _lowLimitChanged = True Then
                Dim foundRows() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='14' and belmemex_as_sect_id=" & _belmemexAsSectId & " and belmemex_tech_class_id=1")
                Dim dr2 As DataRow
                For Each dr2 In foundRows
                    dr2("data_value") = _lowLimitValue
                Next
            End If

            If test_loc_changed = True Then
                ' Only a positive location index is copied; the default -1 and 0 are ignored.
                If test_loc_index > 0 Then
                    Dim foundRows() As DataRow = _testSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("belmemex_as_sect_id=" & _belmemexAsSectId & " and belmemex_tech_class_id=1")
                    Dim dr2 As DataRow
                    For Each dr2 In foundRows
                        dr2("test_loc_item_id") = test_loc_index
                    Next
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads the stored RTG choice from agent preferences into the check box. Any failure, such as
    ''' a missing preference row, is reported through Debug.DisplayError and leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub SetPerformRtgToUserPreference()
        Try
            Dim agentPrefs As AgentPreferences = _uiRef.agentpreferences

            cboxPerformRTG.Checked = agentPrefs.TestSelection(0).McePerformRtgInStandardTest

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Not guarded by _inInitialize, so it runs during FormInitialize too. Checked gates the
    ''' charge-time combo box and its labels; because CheckedChanged fires only on an actual change,
    ''' those controls keep their designer state when the preference equals the current Checked
    ''' value.
    ''' </summary>
    Private Sub cboxPerformRTG_CheckedChanged(sender As Object, e As EventArgs) Handles cboxPerformRTG.CheckedChanged
        Try
            If Not _uiRef Is Nothing Then
                SaveUserPreferenceToPerformRTG(cboxPerformRTG.Checked)
                Me.cboSec.Enabled = cboxPerformRTG.Checked
                Me.lblChargeTimeSeconds.Enabled = cboxPerformRTG.Checked
                Me.lblChargeTime.Enabled = cboxPerformRTG.Checked
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the choice into the first TestSelection preference row. AcceptChanges then commits
    ''' that edit in the preference table before the change is logged.
    ''' </summary>
    Private Sub SaveUserPreferenceToPerformRTG(runTest As Boolean)
        Dim agentPrefs As AgentPreferences = _uiRef.agentpreferences
        agentPrefs.TestSelection(0).McePerformRtgInStandardTest = runTest
        agentPrefs.TestSelection.AcceptChanges()
        Debug.Info($"User Preferences, TestSelection, Perform RTG changed to: {agentPrefs.TestSelection.Item(0).McePerformRtgInStandardTest}")

    End Sub
End Class
