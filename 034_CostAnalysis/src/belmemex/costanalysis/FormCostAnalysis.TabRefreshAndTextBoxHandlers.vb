' Refreshes the replacement-motor, energy-value and cost-analysis tabs of the form from the shared
' CAO object, resets the replacement asset, and attaches KeyDown and Leave handlers to the input
' text boxes. Panels are identified by Tag strings such as "existingNameplate", which
' GetAssetAndAssetValsMappedToTablenameRefs turns into an asset and its nameplate or measured
' values before PopulateTextFields fills that panel. The calculations run in a fixed order: energy
' calculations for both assets first, then the bottom-line comparison, then payback. Many steps
' are wrapped in empty catches, so a failed lookup or control leaves fields as they were instead
' of stopping the form.
Imports belmemex.util

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each entry is a pair {text box, type id}, the shape CreateListsForTheForm builds for
    ''' _searchCriteriaList. The id selects the as_num_data row with that belmemex_as_nc_type_id,
    ''' and its display_value becomes the box's text. For example {tbox_RepMtr_voltage, 9} looks up
    ''' id '9'. When no row matches, indexing the empty result with (0) throws, and the catch skips
    ''' only that pair.
    ''' </summary>
    Public Sub FillSearchCriteria(ByRef array_list_search_criteria As ArrayList)
        Dim data_row As DataRow
        Dim param_pair As Object

        For Each param_pair In array_list_search_criteria
            Try
                ' The id is quoted, so the filter compares it as a string, and only the first
                ' matching row is used.
                data_row = _assetDS.Tables("as_num_data").Select("belmemex_as_nc_type_id = '" & param_pair(1).ToString & "'")(0)
                param_pair(0).text = data_row.Item("display_value")
            Catch ex As Exception

            End Try
        Next
    End Sub


    ''' <summary>
    ''' Recalculation is optional, so callers that only need a redisplay skip it. The formatting
    ''' step comes last because it compares the nameplate panel with the estimated panel, and both
    ''' must already be filled.
    ''' </summary>
    Public Sub refreshReplacementAssetTab(Optional run_calculations As Boolean = False)
        If run_calculations Then
            CAO.ReplacementAsset.Asset.RunMeasuredCalculations()
        End If
        refreshNameplateFields(CAO.ReplacementAsset, pnlRepNameplateInfo)
        refreshNameplateFields(CAO.ReplacementAsset, pnlRepNameplate)
        refreshMeasuredFields(CAO.ReplacementAsset, pnlRepEstimated)
        ConditionalFormating_MeasuredEstimatedColumns(pnlRepNameplate, pnlRepEstimated)
    End Sub


    ''' <summary>
    ''' Shows the existing asset's old-efficiency result in tboxBach.
    ''' </summary>
    Private Sub PopBachBox()
        tboxBach.Text = CAO.ExistingAsset.Asset.RunOldEfficiencyCalculation()
    End Sub


    ''' <summary>
    ''' Same as PopBachBox, but for the replacement asset, written to tboxBach2.
    ''' </summary>
    Private Sub PopBachBox2()
        tboxBach2.Text = CAO.ReplacementAsset.Asset.RunOldEfficiencyCalculation()
    End Sub


    ''' <summary>
    ''' First redisplays the replacement tab without recalculating. Then it copies voltage, HP, KW,
    ''' FLA and speed from the chosen row into the search boxes and sets every range box to "5". A
    ''' row of Nothing only refreshes the tab. Any failure is swallowed.
    ''' </summary>
    Public Sub refreshReplacementMotorTab(ByRef row)
        Try
            refreshReplacementAssetTab()

            row = CType(row, DataRow)

            Try
                If row IsNot Nothing Then
                    ' Each value is kept in the box's Tag as well as shown in its Text, so the
                    ' row's value is still there after the user edits the text.
                    tbox_RepMtr_voltage.Tag = row("Voltage").ToString
                    tbox_RepMtr_horsePower.Tag = row("HP").ToString
                    tbox_RepMtr_kilowatts.Tag = row("KW").ToString
                    tbox_RepMtr_fullLoadAmps.Tag = row("FLA")
                    tbox_RepMtr_speed.Tag = row("Speed")

                    tbox_RepMtr_voltage.Text = tbox_RepMtr_voltage.Tag
                    tbox_RepMtr_horsePower.Text = tbox_RepMtr_horsePower.Tag
                    tbox_RepMtr_kilowatts.Text = tbox_RepMtr_kilowatts.Tag
                    tbox_RepMtr_fullLoadAmps.Text = tbox_RepMtr_fullLoadAmps.Tag
                    tbox_RepMtr_speed.Text = tbox_RepMtr_speed.Tag

                    Dim ctrl As Control
                    ' Every text box in pnlSearchRangeValues gets the same default range of "5".
                    For Each ctrl In pnlSearchRangeValues.Controls
                        If TypeOf (ctrl) Is TextBox Then
                            ctrl.Text = "5"
                        End If
                    Next

                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Resets the replacement tab's controls. Nameplate boxes become "0", estimated boxes and
    ''' labels become "0", search criteria become empty and info labels become "-". The second block
    ''' then replaces the replacement asset object itself.
    ''' </summary>
    Public Sub clearReplacementMotorTabFields()

        Try
            Dim ctrl As Control

            For Each ctrl In pnlRepNameplate.Controls
                If TypeOf (ctrl) Is TextBox Then

                    ctrl.Text = "0"
                    ' The fill colour is reset too, so a box left in the error colour does not
                    ' keep it after clearing.
                    ctrl.BackColor = _defaultNPColor

                End If
            Next

            For Each ctrl In pnlRepEstimated.Controls
                If (TypeOf (ctrl) Is TextBox) Or (TypeOf (ctrl) Is Label) Then
                    ctrl.Text = "0"

                    ' Only these three tags get the estimate colour; every other text box or label
                    ' in the panel gets the no-edit colour.
                    If (ctrl.Tag.Equals("full_load_shaft_output_kw")) Or (ctrl.Tag.Equals("voltage")) Or (ctrl.Tag.Equals("output_shaft_hp")) Then
                        ctrl.BackColor = _defaultESTColor
                    Else
                        ctrl.BackColor = _defaultNoEditColor
                    End If
                End If

            Next

            For Each ctrl In pnlSearchCriteria.Controls
                If TypeOf (ctrl) Is TextBox Then
                    ctrl.Text = ""

                End If
            Next

            For Each ctrl In pnlRepNameplateInfo.Controls
                If TypeOf (ctrl) Is Label Then
                    ctrl.Text = "-"

                End If
            Next

        Catch ex As Exception

        End Try

        Try
            'even tho clearAssetData passes true in, it won't clear the replacement asset data if blank search on submit to sql 
            'button in search window was clicked (this because the replacement asset is already reset by the search window and sc_only set to true)
            'hence need to reset the replacement asset again here. so we can be sure that the replacement asset data is always cleared 
            'when this sub runs
            Dim saved_energy_profile As EnergyProfile = CAO.ReplacementAsset.EnergyProfile
            ' A new CostAnalysisAsset discards all previous replacement values. The same
            ' EnergyProfile object is assigned to it, so it survives the reset.
            CAO.ReplacementAsset = New CostAnalysisAsset()
            CAO.ReplacementAsset.EnergyProfile = saved_energy_profile

            ' The replacement's measured and nameplate frequency are both taken from the existing
            ' asset's nameplate, so the two assets are calculated at the same frequency.
            CAO.ReplacementAsset.Asset.MeasuredValues.Frequency = CAO.ExistingAsset.Asset.NameplateValues.Frequency
            CAO.ReplacementAsset.Asset.NameplateValues.Frequency = CAO.ExistingAsset.Asset.NameplateValues.Frequency
            ' _RAsset must be pointed at the new object; otherwise it would still refer to the
            ' discarded asset.
            _RAsset = CAO.ReplacementAsset

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Recalculates and redisplays the cost-analysis tab. Unlike RunCostAnalysisCalculations, it
    ''' does not run each asset's RunAccountingCalculations, so it uses the accounting values
    ''' already stored.
    ''' </summary>
    Private Sub refreshCostAnalysisTab()
        ' The radio button passed to each asset selects an option for that asset's energy
        ' calculation, and it must be evaluated before the bottom-line and payback steps that use
        ' its results.
        CAO.ExistingAsset.RunEnergyCalculations(RadioButton1.Checked)
        CAO.ReplacementAsset.RunEnergyCalculations(RadioButton3.Checked)

        'run the accounting  and bottom line cost analysis calculations
        CAO.RunBottomLineCostAnalysisCalculations()
        CAO.AccountingInfo.RunPaybackCalculations()

        Dim cost_analysis_asset As CostAnalysisAsset = Nothing
        Dim asset_values_obj As AssetValues = Nothing

        ' The accounting panel on the next call has no lookup of its own and reuses the asset and
        ' values resolved here from the cost-analysis panel's Tag.
        GetAssetAndAssetValsMappedToTablenameRefs(pnlExistingCostAnalysis.Tag, cost_analysis_asset, asset_values_obj)
        PopulateTextFields(CAO, cost_analysis_asset, asset_values_obj, pnlExistingCostAnalysis)

        PopulateTextFields(CAO, cost_analysis_asset, asset_values_obj, pnlExistingAccounting)

        ' The ByRef variables are overwritten with the replacement asset's objects, and
        ' pnlReplacementAccounting then reuses them.
        GetAssetAndAssetValsMappedToTablenameRefs(pnlReplacementCostAnalysis.Tag, cost_analysis_asset, asset_values_obj)
        PopulateTextFields(CAO, cost_analysis_asset, asset_values_obj, pnlReplacementCostAnalysis)

        PopulateTextFields(CAO, cost_analysis_asset, asset_values_obj, pnlReplacementAccounting)

        ' The payback group is filled with Nothing for the asset and values, so PopulateTextFields
        ' is given only CAO there.
        PopulateTextFields(CAO, Nothing, Nothing, gbPaybackAndRecovery)

        Try
            Dim cost_difference As Double = CAO.AccountingInfo.CostDifference

            ' The sign is flipped before it is shown. For example, a CostDifference of -250 is
            ' shown as 250 in green, and 100 is shown as -100 in red.
            cost_difference = cost_difference * -1
            'set the fore color to red if <0, black if = 0, and green if >0 on 'lbl_CostDifference'
            If cost_difference < 0 Then
                lbl_CostDifference.ForeColor = Color.Red
            ElseIf cost_difference > 0 Then
                lbl_CostDifference.ForeColor = Color.Green
            ElseIf cost_difference = 0 Then
                lbl_CostDifference.ForeColor = Color.Black
            End If

            'set the text with a dollar  (currency) formatter 
            lbl_CostDifference.Text() = FormatCurrency(cost_difference.ToString(), 2)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub refreshEnergyValuesTab()
        refreshNameplateFields(CAO.ExistingAsset, gbox_ExistingOperatingHours)
        refreshNameplateFields(CAO.ExistingAsset, gbox_ExistingEnergyPrices)
        refreshNameplateFields(CAO.ReplacementAsset, gbox_ReplacementOperatingHours)
        refreshNameplateFields(CAO.ReplacementAsset, gbox_ReplacementEnergyPrice)
    End Sub


    ''' <summary>
    ''' Runs the full calculation chain. Each step uses the results of the previous one: energy for
    ''' both assets, then each asset's accounting, then the bottom-line comparison, then payback.
    ''' Any exception shows one translated message and stops the remaining steps.
    ''' </summary>
    Private Sub RunCostAnalysisCalculations()
        Try
            'run the energy calculatons
            CAO.ExistingAsset.RunEnergyCalculations(RadioButton1.Checked)
            CAO.ReplacementAsset.RunEnergyCalculations(RadioButton3.Checked)

            'run the two accounting objects calculations first
            CAO.ExistingAsset.Accounting.RunAccountingCalculations()
            CAO.ReplacementAsset.Accounting.RunAccountingCalculations()
            'run the accounting  and bottom line cost analysis calculations
            CAO.RunBottomLineCostAnalysisCalculations()
            CAO.AccountingInfo.RunPaybackCalculations()

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not run cost calculations"))
        End Try
    End Sub


    ''' <summary>
    ''' Maps a panel Tag string to the asset and to the AssetValues object behind that panel.
    ''' Nameplate tags give NameplateValues, while "existingMeasured" and "replacementEstimated"
    ''' both give MeasuredValues. An unknown string leaves both ByRef arguments unchanged, so the
    ''' caller keeps its previous values.
    ''' </summary>
    Private Sub GetAssetAndAssetValsMappedToTablenameRefs(table_name As String,
                                                          ByRef cost_analysis_asset As CostAnalysisAsset,
                                                          ByRef asset_values_obj As AssetValues)
        Try

            Select Case table_name
                Case "existingNameplate"
                    cost_analysis_asset = CAO.ExistingAsset
                    asset_values_obj = CAO.ExistingAsset.Asset.NameplateValues
                Case "existingMeasured"
                    cost_analysis_asset = CAO.ExistingAsset
                    asset_values_obj = CAO.ExistingAsset.Asset.MeasuredValues
                Case "replacementNameplate"
                    cost_analysis_asset = CAO.ReplacementAsset
                    asset_values_obj = CAO.ReplacementAsset.Asset.NameplateValues
                Case "replacementEstimated"
                    cost_analysis_asset = CAO.ReplacementAsset
                    asset_values_obj = CAO.ReplacementAsset.Asset.MeasuredValues
            End Select

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Attaches handlers to the text boxes. Calling this more than once attaches each handler
    ''' again, and the handler then runs once per attachment on every event.
    ''' </summary>
    Private Sub AddHandlersToTextBoxes()
        'operating hours and energy prices tab
        AddHandler tbox_RepMtr_hours_day.KeyDown, AddressOf handler_EnergyInformation_KeyDown
        AddHandler tbox_RepMtr_days_year.KeyDown, AddressOf handler_EnergyInformation_KeyDown
        AddHandler tbox_hours_day.KeyDown, AddressOf handler_EnergyInformation_KeyDown
        AddHandler tbox_days_year.KeyDown, AddressOf handler_EnergyInformation_KeyDown

        'leave handlers
        AddHandler tbox_RepMtr_hours_day.Leave, AddressOf handlerReplacementMotorOperatingHoursLeaveEntryChecker
        AddHandler tbox_RepMtr_days_year.Leave, AddressOf handlerReplacementMotorOperatingHoursLeaveEntryChecker
        AddHandler tbox_hours_day.Leave, AddressOf handlerOperatingHoursLeaveEntryChecker
        AddHandler tbox_days_year.Leave, AddressOf handlerOperatingHoursLeaveEntryChecker

        'Cost analysis tab textboxes
        Dim ctrl As Control
        ' The panels are walked by control type, so a text box added to one of these panels later
        ' gets the handlers without any change here.
        For Each ctrl In pnlExistingAccounting.Controls
            Try
                If TypeOf (ctrl) Is TextBox Then
                    AddHandler ctrl.KeyDown, AddressOf handler_CostAnalysis_KeyDown
                    AddHandler ctrl.Leave, AddressOf handler_COSTANALYSIS_Existing_Asset_TextBoxes_Leave
                End If
            Catch ex As Exception

            End Try
        Next

        For Each ctrl In pnlReplacementAccounting.Controls
            Try
                If TypeOf (ctrl) Is TextBox Then
                    AddHandler ctrl.KeyDown, AddressOf handler_CostAnalysis_KeyDown
                    ' The replacement accounting boxes are given the same Leave handler as the
                    ' existing accounting boxes.
                    AddHandler ctrl.Leave, AddressOf handler_COSTANALYSIS_Existing_Asset_TextBoxes_Leave
                End If
            Catch ex As Exception

            End Try
        Next

        For Each ctrl In pnlExisitngNameplate.Controls
            Try
                If TypeOf (ctrl) Is TextBox Then
                    AddHandler ctrl.KeyDown, AddressOf handler_AssetInformation_Keydown
                    AddHandler ctrl.Leave, AddressOf handler_AssetInformation_Leave
                End If
            Catch ex As Exception

            End Try
        Next

        'adding speed textbox to asset nameplate information
        AddHandler tboxMeasured_Speed.KeyDown, AddressOf handler_AssetInformation_Keydown
        AddHandler tboxMeasured_Speed.Leave, AddressOf handler_AssetInformation_Leave

        For Each ctrl In pnlRepNameplate.Controls
            Try
                If TypeOf (ctrl) Is TextBox Then
                    AddHandler ctrl.KeyDown, AddressOf handler_ReplacementAsset_Keydown
                    AddHandler ctrl.Leave, AddressOf handler_ReplacementAsset_Leave
                End If
            Catch ex As Exception

            End Try
        Next

        For Each ctrl In pnlRepEstimated.Controls
            Try
                If TypeOf (ctrl) Is TextBox Then
                    AddHandler ctrl.KeyDown, AddressOf handler_ReplacementAsset_Keydown
                    AddHandler ctrl.Leave, AddressOf handler_ReplacementAsset_Leave
                End If
            Catch ex As Exception

            End Try
        Next

        AddHandler tbox_interestRate.KeyDown, AddressOf handler_COSTANALYSIS_InterestRate_TextBoxes_KeyDown
        AddHandler tbox_interestRate.Leave, AddressOf handler_COSTANALYSIS_InterestRate_TextBoxes_Leave

        For Each ctrl In gbox_ExistingEnergyPrices.Controls
            If TypeOf (ctrl) Is TextBox Then
                AddHandler ctrl.KeyDown, AddressOf handler_ENERGY_TextBoxes_KeyDown
                AddHandler ctrl.Leave, AddressOf handler_ENERGY_TextBoxes_Leave
            End If
        Next

        For Each ctrl In gbox_ReplacementEnergyPrice.Controls
            If TypeOf (ctrl) Is TextBox Then
                AddHandler ctrl.KeyDown, AddressOf handler_ENERGY_TextBoxes_KeyDown
                AddHandler ctrl.Leave, AddressOf handler_ENERGY_TextBoxes_Leave
            End If
        Next
    End Sub


    ''' <summary>
    ''' On error, the box takes the error colour and selects all its text so the next keystroke
    ''' replaces the bad entry. Otherwise four tags get the estimate colour and every other box gets
    ''' the user-input colour.
    ''' </summary>
    Public Sub handleTextBoxError(ByVal text_box As TextBox,
                                  has_error As Boolean)
        If has_error Then
            text_box.BackColor = _defaultErrorColor
            text_box.SelectAll()
        Else
            If (text_box.Tag.Equals("full_load_shaft_output_kw")) Or (text_box.Tag.Equals("total_input_kw")) Or (text_box.Tag.Equals("perc_full_load")) Or (text_box.Tag.Equals("torque")) Then
                text_box.BackColor = _defaultESTColor
            Else
                text_box.BackColor = _tboxBackColor_userInputvalue
            End If
        End If

    End Sub


    ''' <summary>
    ''' On error, this behaves like handleTextBoxError. Otherwise the colour depends on the parent
    ''' panel's Tag and the box's own Tag. A parent Tag not listed here leaves the current colour,
    ''' including the error colour.
    ''' </summary>
    Public Sub handleTextBoxCalculationError(ByVal text_box As TextBox,
                                             has_error As Boolean)
        If has_error Then
            text_box.BackColor = _defaultErrorColor
            text_box.SelectAll()
        Else
            Dim tmp As Object = text_box.Parent.Tag
            Select Case tmp
                Case "existingNameplate"
                    ' Both branches assign the nameplate colour, so every box in this panel gets
                    ' it whatever its Tag.
                    If (text_box.Tag.Equals("full_load_shaft_output_kw")) Or (text_box.Tag.Equals("total_input_kw")) Or (text_box.Tag.Equals("perc_full_load")) Or (text_box.Tag.Equals("torque")) Or (text_box.Tag.Equals("synchronous_speed")) Then
                        text_box.BackColor = _defaultNPColor
                    Else
                        text_box.BackColor = _defaultNPColor
                    End If
                Case "existingMeasured"
                    If (text_box.Tag.Equals("speed")) Then
                        text_box.BackColor = _defaultESTColor
                    Else
                        text_box.BackColor = _defaultNoEditColor
                    End If
                Case "replacementNameplate"
                    If (text_box.Tag.Equals("full_load_shaft_output_kw")) Or (text_box.Tag.Equals("total_input_kw")) Or (text_box.Tag.Equals("perc_full_load")) Or (text_box.Tag.Equals("torque")) Or (text_box.Tag.Equals("synchronous_speed")) Then
                        text_box.BackColor = _defaultNPColor
                    Else
                        text_box.BackColor = _defaultNPColor
                    End If
                Case "replacementEstimated"
                    ' In the estimated panel, these three tags get the estimate colour and every
                    ' other box gets MintCream.
                    If (text_box.Tag.Equals("voltage")) Or (text_box.Tag.Equals("output_shaft_hp")) Or (text_box.Tag.Equals("full_load_shaft_output_kw")) Then
                        text_box.BackColor = _defaultESTColor
                    Else
                        text_box.BackColor = Color.MintCream
                    End If
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Inserts or updates a row keyed by key_column = key_val. When a matching row exists, only
    ''' val1 is written and the val2 and val3 arguments are ignored. For example, key 'x' absent
    ''' with is_val2 True adds a row holding the key, val1 and val2. Errors such as an unknown table
    ''' or column are swallowed.
    ''' </summary>
    Private Sub AddChangeRow(table_name As String,
                             key_column As String,
                             key_val As String,
                             ByRef incoming_dataset As DataSet,
                             val1_column_name As String,
                             val1_value As String,
                             Optional is_val2 As Boolean = False,
                             Optional val2_column_name As String = "",
                             Optional val2_value As String = "",
                             Optional is_val3 As Boolean = False,
                             Optional val3_column_name As String = "",
                             Optional val3_value As String = "")
        Dim data_row As DataRow
        Dim data_rows As DataRow()
        Try
            ' The key is wrapped in single quotes in the filter, and only the first match is
            ' updated.
            data_rows = incoming_dataset.Tables(table_name).Select(key_column & " = '" & key_val & "'")
            If data_rows.Length > 0 Then
                data_rows(0).Item(val1_column_name) = val1_value
            Else
                data_row = incoming_dataset.Tables(table_name).NewRow
                data_row.Item(key_column) = key_val
                data_row.Item(val1_column_name) = val1_value
                If is_val2 Then
                    data_row.Item(val2_column_name) = val2_value
                End If
                If is_val3 Then
                    data_row.Item(val3_column_name) = val3_value
                End If
                incoming_dataset.Tables(table_name).Rows.Add(data_row)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub FormCostAnalysis_FormClosing(ByVal sender As Object,
                                             ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window leaves the open-forms register it was added to under its hash code (CostAnalysisInterface).
        openFormData.removeForm(Me.GetHashCode)
        ' If the search form is already Nothing, the dispose call throws and the empty catch
        ' absorbs it.
        Try
            _refSearchResult.dispose()
            _refSearchResult = Nothing
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Lets other code release the search form. Repeated calls end in the empty catch once the
    ''' reference is Nothing.
    ''' </summary>
    Public Sub DeReferenceSearchForm()
        Try
            _refSearchResult.dispose()
            _refSearchResult = Nothing
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the lookup lists used by the search and nameplate code. Each text box is paired with
    ''' a type id, and the same id is used in both lists: voltage 9, HP 8, KW 7, FLA 10, speed 13.
    ''' </summary>
    Public Sub CreateListsForTheForm()
        ' _valuesList entries are {id as string, value box, range box}. This list is not recreated
        ' here, so a second call appends duplicate entries, while the two lists below are
        ' replaced.
        _valuesList.Add(New Object() {"9", tbox_RepMtr_voltage, tbox_VRange})
        _valuesList.Add(New Object() {"8", tbox_RepMtr_horsePower, tbox_HPRange})
        _valuesList.Add(New Object() {"7", tbox_RepMtr_kilowatts, tbox_KWRange})
        _valuesList.Add(New Object() {"10", tbox_RepMtr_fullLoadAmps, tbox_FLARange})
        _valuesList.Add(New Object() {"13", tbox_RepMtr_speed, tbox_RPMRange})

        _searchCriteriaList = New ArrayList()
        ' The {text box, id} order matches what FillSearchCriteria reads, as param_pair(0) and
        ' param_pair(1).
        _searchCriteriaList.Add(New Object() {tbox_RepMtr_voltage, 9})
        _searchCriteriaList.Add(New Object() {tbox_RepMtr_horsePower, 8})
        _searchCriteriaList.Add(New Object() {tbox_RepMtr_kilowatts, 7})
        _searchCriteriaList.Add(New Object() {tbox_RepMtr_fullLoadAmps, 10})
        _searchCriteriaList.Add(New Object() {tbox_RepMtr_speed, 13})

        _nameplateColumnList = New ArrayList()
        _nameplateColumnList.Add(New Object() {tboxNameplate_Voltage, 9})
        _nameplateColumnList.Add(New Object() {tboxNameplate_OutputShaftHP, 8})
        _nameplateColumnList.Add(New Object() {tboxNameplate_ServiceFactor, 12})
        _nameplateColumnList.Add(New Object() {tboxNameplate_CurrentFLA, 10})
        _nameplateColumnList.Add(New Object() {tboxNameplate_Speed, 13})
        _nameplateColumnList.Add(New Object() {tboxNameplate_Efficiency, 11})
        _nameplateColumnList.Add(New Object() {tboxNameplate_TotalInputKW, 7})
        _nameplateColumnList.Add(New Object() {tboxNameplate_PowerFactor, 6})
    End Sub

End Class
End Namespace
