' Partial form code that backs the measured-values and replacement-motor tabs of the cost analysis
' form. getAssetVal turns a string key into a value read from the asset's nameplate
' identification, from a caller-chosen AssetValues set, from the asset's energy profile, or from
' accounting data held either on the asset or on the whole analysis. The range buttons are wired
' so that each direction shares one click handler. Each button's Tag holds its range textbox. The
' two operating-hours checkers parse typed hours into the existing or replacement asset of CAO,
' then show the derived hours per year or an error. The copy button clears the replacement tab,
' copies the existing asset's values across with nameplate fallbacks, and refreshes the tab.
Imports FarPoint.Win.Spread.CellType
Imports belmemex.common
Imports belmemex.util

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The key picks both the source object and the property. Names that no case matches leave r at
    ''' Nothing. Any exception, such as a missing sub-object, also returns Nothing, so a caller
    ''' cannot tell a failed read from an empty value.
    ''' </summary>
    Private Function getAssetVal(cost_analysis_obj As CostAnalysisObject, cost_analysis_asset As CostAnalysisAsset, asset_values_obj As AssetValues, property_name As String) As Object

        Try

            Dim r As Object = Nothing
            Select Case property_name

                '/** nameplateID */
                Case "location" : r = cost_analysis_asset.Asset.NameplateIdentification.Location
                Case "motor_name" : r = cost_analysis_asset.Asset.NameplateIdentification.MotorName
                Case "asset_id"
                Case "asset_UUID" : r = cost_analysis_asset.Asset.NameplateIdentification.AssetUUID
                Case "circuit" : r = cost_analysis_asset.Asset.NameplateIdentification.Circuit
                Case "motor_type" : r = cost_analysis_asset.Asset.NameplateIdentification.MotorType
                Case "manufacturer" : r = cost_analysis_asset.Asset.NameplateIdentification.Manufacturer
                Case "model_num" : r = cost_analysis_asset.Asset.NameplateIdentification.ModelNumber
                Case "serial_num" : r = cost_analysis_asset.Asset.NameplateIdentification.SerialNumber
                Case "enclosure" : r = cost_analysis_asset.Asset.NameplateIdentification.Enclosure
                Case "insulation" : r = cost_analysis_asset.Asset.NameplateIdentification.Insulation
                Case "frame" : r = cost_analysis_asset.Asset.NameplateIdentification.Frame

                '/** AssetValues */
                Case "voltage" : r = asset_values_obj.Voltage
                Case "output_shaft_hp" : r = asset_values_obj.OutputShaftHP
                Case "service_factor" : r = asset_values_obj.ServiceFactor
                Case "full_load_shaft_output_kw" : r = asset_values_obj.FullLoadShaftOutput
                Case "total_input_kw" : r = asset_values_obj.TotalInputKW
                Case "current_fla" : r = asset_values_obj.CurrentFLA
                Case "power_factor" : r = asset_values_obj.PowerFactor
                Case "speed" : r = asset_values_obj.Speed
                Case "synchronous_speed" : r = asset_values_obj.SynchronousSpeed
                Case "efficiency" : r = asset_values_obj.Efficiency
                Case "perc_full_load" : r = asset_values_obj.PercentFullLoad
                Case "torque" : r = asset_values_obj.Torque

                '/** EnergyProfile */
                Case "hours_day" : r = cost_analysis_asset.EnergyProfile.HoursDay
                Case "days_year" : r = cost_analysis_asset.EnergyProfile.DaysYear
                Case "hours_year"
                Case "energy_price" : r = cost_analysis_asset.EnergyProfile.EnergyPrice
                Case "monthly_demand" : r = cost_analysis_asset.EnergyProfile.MonthlyDemand
                Case "peak_demand_months" : r = cost_analysis_asset.EnergyProfile.PeakDemandMonths

                '/** Accounting */
                Case "repair_replace" : r = cost_analysis_asset.Accounting.RepairReplace
                Case "final_cost_motor" : r = cost_analysis_asset.Accounting.FinalCostMotor
                Case "discount" : r = cost_analysis_asset.Accounting.Discount
                Case "removal_install" : r = cost_analysis_asset.Accounting.RemoveInstall
                Case "salvage" : r = cost_analysis_asset.Accounting.Salvage
                Case "misc_costs" : r = cost_analysis_asset.Accounting.MiscCosts
                Case "annual_energy_usage" : r = cost_analysis_asset.Accounting.AnnualEnergyUsage
                Case "annual_demand_charges" : r = cost_analysis_asset.Accounting.AnnualDemandCharges
                Case "total_annual_energy_cost" : r = cost_analysis_asset.Accounting.TotalAnnualEnergyCost
                ' Unlike the per-asset accounting keys around it, these four read from the
                ' analysis-wide AccountingInfo. They return the same value whichever asset is
                ' passed.
                Case "annual_savings" : r = cost_analysis_obj.AccountingInfo.AnnualSavings
                Case "total_cost" : r = cost_analysis_asset.Accounting.TotalCost
                Case "capital_recovery" : r = cost_analysis_obj.AccountingInfo.CapitalRecovery
                Case "simple_payback" : r = cost_analysis_obj.AccountingInfo.SimplePayback
                Case "interest_rate" : r = cost_analysis_obj.AccountingInfo.InterestRate
            End Select
            Return r
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Each entry is a string key, a replacement-motor value textbox and its matching range
    ''' textbox. Add appends, so every call adds five more entries.
    ''' </summary>
    Private Sub CreateValuesTBoxList()
        _valuesList.Add(New Object() {"9", tbox_RepMtr_voltage, tbox_VRange})
        _valuesList.Add(New Object() {"8", tbox_RepMtr_horsePower, tbox_HPRange})
        _valuesList.Add(New Object() {"7", tbox_RepMtr_kilowatts, tbox_KWRange})
        _valuesList.Add(New Object() {"10", tbox_RepMtr_fullLoadAmps, tbox_FLARange})
        _valuesList.Add(New Object() {"13", tbox_RepMtr_speed, tbox_RPMRange})
    End Sub

#Region "Measured Values Tab Functions"
    ''' <summary>
    ''' The Tag on each button holds the range textbox it adjusts, which lets one shared handler per
    ''' direction serve all five quantities. AddHandler attaches again on every call, so this should
    ''' run once or each click fires the handler several times.
    ''' </summary>
    Public Sub SetupRangeButtons()
        btnRangeDown_V.Tag = tbox_VRange
        btnRangeDown_HP.Tag = tbox_HPRange
        btnRangeDown_kW.Tag = tbox_KWRange
        btnRangeDown_FLA.Tag = tbox_FLARange
        btnRangeDown_RPM.Tag = tbox_RPMRange

        btnRangeUp_V.Tag = tbox_VRange
        btnRangeUp_HP.Tag = tbox_HPRange
        btnRangeUp_kW.Tag = tbox_KWRange
        btnRangeUp_FLA.Tag = tbox_FLARange
        btnRangeUp_RPM.Tag = tbox_RPMRange

        AddHandler btnRangeDown_V.Click, AddressOf btnRangeDown_Click
        AddHandler btnRangeDown_HP.Click, AddressOf btnRangeDown_Click
        AddHandler btnRangeDown_kW.Click, AddressOf btnRangeDown_Click
        AddHandler btnRangeDown_FLA.Click, AddressOf btnRangeDown_Click
        AddHandler btnRangeDown_RPM.Click, AddressOf btnRangeDown_Click

        AddHandler btnRangeUp_V.Click, AddressOf btnRangeUp_Click
        AddHandler btnRangeUp_HP.Click, AddressOf btnRangeUp_Click
        AddHandler btnRangeUp_kW.Click, AddressOf btnRangeUp_Click
        AddHandler btnRangeUp_FLA.Click, AddressOf btnRangeUp_Click
        AddHandler btnRangeUp_RPM.Click, AddressOf btnRangeUp_Click
    End Sub
#End Region

#Region "Replacement Motor Tab Functions"
    ''' <summary>
    ''' Handled stops the default Enter behaviour. Focus then moves forward to the next tab-stop
    ''' control, searching nested containers. Because wrap is False, focus stays put on the last
    ''' control.
    ''' </summary>
    Private Sub handler_EnergyInformation_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Try
                e.Handled = True
                SelectNextControl(ActiveControl, True, True, True, False)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both fields are parsed independently, so each bad box is coloured even when the other also
    ''' fails. If both fail, the message shown is the days_year one, since it is assigned last. Any
    ''' other failure is swallowed by the outer Catch and leaves the labels as they were.
    ''' </summary>
    Private Sub handlerOperatingHoursLeaveEntryChecker(sender As Object, e As EventArgs)
        Try

            lbl_invalidEntry.Text = ""
            Dim invalid_message As String = ""
            Dim hasError As Boolean = False

            ' hours_day
            Try
                ' The colour is reset before parsing so that a corrected entry loses its earlier
                ' error colour. A parse or setter exception repaints it below.
                tbox_hours_day.BackColor = _tboxBackColor_userInputvalue
                CAO.ExistingAsset.EnergyProfile.HoursDay = ParseNumberToInvariantCulture(tbox_hours_day.Text)
            Catch ex As Exception
                tbox_hours_day.BackColor = _defaultErrorColor
                invalid_message = ex.Message
                hasError = True
            End Try

            ' days_year
            Try
                tbox_days_year.BackColor = _tboxBackColor_userInputvalue
                CAO.ExistingAsset.EnergyProfile.DaysYear = ParseNumberToInvariantCulture(tbox_days_year.Text)
            Catch ex As Exception
                tbox_days_year.BackColor = _defaultErrorColor
                invalid_message = ex.Message
                hasError = True
            End Try

            ' hours_year
            If hasError = False Then
                ' Hours per year is only read after both inputs have been stored. For example, 8
                ' hours a day and 250 days a year stored here would be shown through HoursYear,
                ' while any failure shows "-" instead.
                lbl_hours_year.Text = CAO.ExistingAsset.EnergyProfile.HoursYear.ToString()
            Else
                lbl_invalidEntry.Text = invalid_message
                lbl_hours_year.Text = "-"
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the existing-asset checker but writes to CAO.ReplacementAsset and uses the
    ''' replacement-tab labels. The one difference is that an outer failure here is reported rather
    ''' than swallowed.
    ''' </summary>
    Private Sub handlerReplacementMotorOperatingHoursLeaveEntryChecker(sender As Object, e As EventArgs)
        Try
            lbl_RM_invalidEntry.Text = ""
            Dim invalid_message As String = ""
            Dim hasError As Boolean = False
            ' hours_day
            Try
                tbox_RepMtr_hours_day.BackColor = _tboxBackColor_userInputvalue
                CAO.ReplacementAsset.EnergyProfile.HoursDay = ParseNumberToInvariantCulture(tbox_RepMtr_hours_day.Text)
            Catch ex As Exception
                tbox_RepMtr_hours_day.BackColor = _defaultErrorColor
                invalid_message = ex.Message
                hasError = True
            End Try

            ' days_year
            Try
                tbox_RepMtr_days_year.BackColor = _tboxBackColor_userInputvalue
                CAO.ReplacementAsset.EnergyProfile.DaysYear = ParseNumberToInvariantCulture(tbox_RepMtr_days_year.Text)
            Catch ex As Exception
                tbox_RepMtr_days_year.BackColor = _defaultErrorColor
                invalid_message = ex.Message
                hasError = True
            End Try

            ' hours_year
            If Not hasError Then
                lbl_RepMtr_hours_year.Text = CAO.ReplacementAsset.EnergyProfile.HoursYear.ToString()
            Else
                lbl_RM_invalidEntry.Text = invalid_message
                lbl_RepMtr_hours_year.Text = "-"
            End If
        Catch ex As Exception
            ' sender is typed Object, so this call is late-bound. It only works for a sender that
            ' exposes a BackColor property.
            sender.backcolor = _defaultErrorColor
            lbl_RM_invalidEntry.Text = ex.Message
            lbl_RepMtr_hours_year.Text = "-"
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Clearing first means fields the copy does not touch start empty. Copying
    ''' before refreshing means the tab shows the copied values.
    ''' </summary>
    Private Sub btn_copyExisitingNameplate_Click(sender As Object, e As EventArgs) Handles btn_copyExisitingNameplate.Click
        ' 1.) null/empty entire replacement asset all fields
        clearReplacementMotorTabFields()
        ' 2-4) Copy exisiting asset values: Nameplate, Measured, and Energy Profile
        CopyExisintingAssetValues(_EAsset, _RAsset)
        refreshReplacementAssetTab(False)
    End Sub

    ''' <summary>
    ''' The nameplate identification, nameplate values and measured values are assigned from Clone()
    ''' results rather than by sharing the existing asset's references. The five energy-profile
    ''' fields are copied one by one into the replacement's own EnergyProfile object. An exception
    ''' part-way leaves a partial copy and is not reported.
    ''' </summary>
    Private Sub CopyExisintingAssetValues(ByRef ea_cost_analysis_asset As CostAnalysisAsset, ByRef ra_cost_analysis_asset As CostAnalysisAsset)
        ' 2.) Copy NamplateIdentification, NameplateValues, MeasuredValues, and EnergyProfile objects
        Try
            ra_cost_analysis_asset.Asset.NameplateIdentification = CType(ea_cost_analysis_asset.Asset.NameplateIdentification.[Clone](), NameplateIdentification)
            ra_cost_analysis_asset.Asset.NameplateValues = CType(ea_cost_analysis_asset.Asset.NameplateValues.[Clone](), AssetValues)
            ra_cost_analysis_asset.Asset.MeasuredValues = CType(ea_cost_analysis_asset.Asset.MeasuredValues.[Clone](), AssetValues)
            ra_cost_analysis_asset.EnergyProfile.HoursDay = ea_cost_analysis_asset.EnergyProfile.HoursDay
            ra_cost_analysis_asset.EnergyProfile.DaysYear = ea_cost_analysis_asset.EnergyProfile.DaysYear
            ra_cost_analysis_asset.EnergyProfile.EnergyPrice = ea_cost_analysis_asset.EnergyProfile.EnergyPrice
            ra_cost_analysis_asset.EnergyProfile.MonthlyDemand = ea_cost_analysis_asset.EnergyProfile.MonthlyDemand
            ra_cost_analysis_asset.EnergyProfile.PeakDemandMonths = ea_cost_analysis_asset.EnergyProfile.PeakDemandMonths

            ' Each fallback tests the existing asset's measured value and writes the replacement's
            ' measured value. For example, if measured HP is 0 and nameplate HP is 50, the
            ' replacement's measured HP becomes 50.
            If (ea_cost_analysis_asset.Asset.MeasuredValues.OutputShaftHP = 0.0#) Then
                ra_cost_analysis_asset.Asset.MeasuredValues.OutputShaftHP = ea_cost_analysis_asset.Asset.NameplateValues.OutputShaftHP
            End If

            If (ea_cost_analysis_asset.Asset.MeasuredValues.Voltage = 0.0#) Then
                ra_cost_analysis_asset.Asset.MeasuredValues.Voltage = ea_cost_analysis_asset.Asset.NameplateValues.Voltage
            End If

            If (ea_cost_analysis_asset.Asset.MeasuredValues.FullLoadShaftOutput = 0.0#) Then
                ra_cost_analysis_asset.Asset.MeasuredValues.FullLoadShaftOutput = ea_cost_analysis_asset.Asset.NameplateValues.FullLoadShaftOutput
            End If
            ' This runs after the three fallbacks, so the derived measured values are computed
            ' from the filled-in inputs rather than from zeros.
            ra_cost_analysis_asset.Asset.RunMeasuredCalculations()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Fills the given container from the nameplate AssetValues set. Its only difference from
    ''' refreshMeasuredFields is which set is passed.
    ''' </summary>
    Private Function refreshNameplateFields(ByRef cost_analysis_asset As CostAnalysisAsset, ByRef container_obj As Object) As Boolean
        Return PopulateTextFields(CAO, cost_analysis_asset, cost_analysis_asset.Asset.NameplateValues, container_obj)
    End Function

    ''' <summary>
    ''' Same population path as refreshNameplateFields, but with the measured AssetValues set, so
    ''' value keys resolve to the measured readings.
    ''' </summary>
    Private Function refreshMeasuredFields(ByRef cost_analysis_asset As CostAnalysisAsset, ByRef container_obj As Object) As Boolean
        Return PopulateTextFields(CAO, cost_analysis_asset, cost_analysis_asset.Asset.MeasuredValues, container_obj)
    End Function

#End Region

End Class
End Namespace
