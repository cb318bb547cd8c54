' Fills the cost analysis form's text controls from the asset, measured values and accounting
' results, and refreshes the tab pages when the user switches between them. PopulateTextFields
' walks a container's controls and picks each value by the control's Tag string. Numbers use a
' per-field digit count from _roundingHash, looked up under the same key as the tag. The tab
' handler copies measured values into the estimated ones on the first visit to the replacement
' motor tab, and reruns the calculations on every visit to the cost analysis tab.
' refreshAssetInformationTab redraws the nameplate and measured panels from _EAsset.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms.ToolStripButton


Namespace belmemex.costanalysis
    Partial Public Class FormCostAnalysis
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Returns True when every control has been visited, because errors on single controls are
        ''' caught inside the loop and never reach the outer handler. It returns False only when the
        ''' loop itself fails. container_obj is typed Object, so its controls member is resolved
        ''' late at run time, and an object without that member lands in the outer Catch. Controls
        ''' whose Tag matches no case keep their current text.
        ''' </summary>
        Private Function PopulateTextFields(ByRef cost_analysis_obj As CostAnalysisObject, ByRef cost_analysis_asset As CostAnalysisAsset, ByRef asset_values As AssetValues, ByRef container_obj As Object) As Boolean
            Dim was_successful As Boolean
            Try

                For Each ctrl As Control In container_obj.controls
                    Try
                        ' Tag is an Object and is converted to String here. A control with no tag
                        ' gives Nothing, which matches no case, so the control is left alone.
                        Dim tag As String = ctrl.Tag
                        Select Case tag
                            Case "location"
                                ' The nameplate fields are copied as they are, with no formatting.
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Location
                            Case "motor_name"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.MotorName
                            Case "asset_id"

                            Case "asset_UUID"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.AssetUUID
                            Case "circuit"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Circuit
                            Case "motor_type"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.MotorType
                            Case "manufacturer"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Manufacturer
                            Case "model_num"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.ModelNumber
                            Case "serial_num"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.SerialNumber
                            Case "enclosure"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Enclosure
                            Case "insulation"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Insulation
                            Case "frame"
                                ctrl.Text = cost_analysis_asset.Asset.NameplateIdentification.Frame
                            Case "voltage"
                                ' FormatNumber's second argument is the number of digits after the
                                ' decimal point. For example, if the "voltage" entry is 1, a value
                                ' of 460.27 is shown as 460.3. If a key is missing from
                                ' _roundingHash, the error is caught per control and the field is
                                ' skipped.
                                ctrl.Text = FormatNumber(asset_values.Voltage.ToString(), _roundingHash.Item("voltage"))
                            Case "output_shaft_hp"
                                ctrl.Text = FormatNumber(asset_values.OutputShaftHP.ToString(), _roundingHash.Item("output_shaft_hp"))
                            Case "service_factor"
                                ctrl.Text = FormatNumber(asset_values.ServiceFactor.ToString(), _roundingHash.Item("service_factor"))
                            Case "full_load_shaft_output_kw"
                                ctrl.Text = FormatNumber(asset_values.FullLoadShaftOutput.ToString(), _roundingHash.Item("full_load_shaft_output_kw"))
                            Case "total_input_kw"
                                ctrl.Text = FormatNumber(asset_values.TotalInputKW.ToString(), _roundingHash.Item("total_input_kw"))
                            Case "current_fla"
                                ctrl.Text = FormatNumber(asset_values.CurrentFLA.ToString(), _roundingHash.Item("current_fla"))
                            Case "power_factor"
                                Dim power_factor As Double

                                ' A power factor above 1 or below -1 flags the control, for
                                ' example 1.05. A value inside the range, for example 0.85, clears
                                ' the flag. The check runs again on every refresh, so a control
                                ' that was flagged earlier is reset when the value comes back into
                                ' range.
                                Try 'flag the field if the power factor is out of range'
                                    power_factor = asset_values.PowerFactor
                                    If power_factor > 1 Or power_factor < -1 Then
                                        handleTextBoxCalculationError(ctrl, True)
                                    Else
                                        handleTextBoxCalculationError(ctrl, False)
                                    End If

                                Catch ex As Exception 'there has been some error'
                                    ctrl.Text = power_factor.ToString() 'at least display the value and ignore the error'
                                End Try
                                ' Runs after the Try block whatever the range check found, so the
                                ' field always ends up with the rounded value.
                                ctrl.Text = FormatNumber(power_factor.ToString(), _roundingHash.Item("power_factor"))
                            Case "speed"
                                ctrl.Text = FormatNumber(asset_values.Speed.ToString(), _roundingHash.Item("speed"))
                            Case "synchronous_speed"
                                ctrl.Text = FormatNumber(asset_values.SynchronousSpeed.ToString(), _roundingHash.Item("synchronous_speed"))
                            Case "efficiency"
                                ' FormatPercent multiplies by 100 and uses the locale's default
                                ' digits, so an efficiency of 0.925 shows as about 92.5 percent.
                                ctrl.Text = FormatPercent(asset_values.Efficiency)
                            Case "perc_full_load"
                                ' The value is turned into a string first, and only a non-empty
                                ' string is formatted. Otherwise the control keeps whatever text
                                ' it had.
                                Dim perc_full_load As String = asset_values.PercentFullLoad.ToString()
                                If (perc_full_load = "" Or perc_full_load Is Nothing) Then
                                    'do nothing'
                                Else
                                    ' Passes the string to FormatPercent, which relies on Visual
                                    ' Basic converting it back to a number.
                                    ctrl.Text = FormatPercent(perc_full_load)
                                End If
                            Case "torque"
                                ctrl.Text = FormatNumber(asset_values.Torque.ToString(), _roundingHash.Item("torque"))


                                'COST ANALYSIS

                                'ENERGY PROFILE'

                            Case "hours_day"
                                ' Hours and days are assigned straight to Text, with Visual
                                ' Basic's implicit conversion and no rounding.
                                ctrl.Text = cost_analysis_asset.EnergyProfile.HoursDay
                            Case "days_year"
                                ctrl.Text = cost_analysis_asset.EnergyProfile.DaysYear
                            Case "hours_year"
                                ctrl.Text = cost_analysis_asset.EnergyProfile.HoursYear
                            Case "energy_price"
                                ' The currency fields use FormatCurrency with the digit count from
                                ' the hash, so the locale's currency symbol and grouping are
                                ' added.
                                ctrl.Text = FormatCurrency(cost_analysis_asset.EnergyProfile.EnergyPrice.ToString(), _roundingHash.Item("energy_price"))
                            Case "monthly_demand"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.EnergyProfile.MonthlyDemand.ToString(), _roundingHash.Item("monthly_demand"))
                            Case "peak_demand_months"
                                ' The peak demand month count is shown as plain text, with no
                                ' rounding entry.
                                ctrl.Text = cost_analysis_asset.EnergyProfile.PeakDemandMonths.ToString()

                                'ACCOUNTING'
                            Case "repair_replace"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.RepairReplace.ToString(), _roundingHash.Item("repair_replace"))
                            Case "final_cost_motor"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.FinalCostMotor.ToString(), _roundingHash.Item("final_cost_motor"))
                            Case "discount"
                                ' The discount is formatted as a percent, so a stored 0.05 shows
                                ' as 5 percent.
                                ctrl.Text = FormatPercent(cost_analysis_asset.Accounting.Discount.ToString())
                            Case "removal_install"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.RemoveInstall.ToString(), _roundingHash.Item("removal_install"))
                            Case "salvage"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.Salvage.ToString(), _roundingHash.Item("salvage"))
                            Case "misc_costs"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.MiscCosts.ToString(), _roundingHash.Item("misc_costs"))

                                'ENERGY VALUES'
                            Case "annual_energy_usage"
                                ' The annual energy usage is a plain number, not currency, even
                                ' though it sits beside the currency fields.
                                ctrl.Text = FormatNumber(cost_analysis_asset.Accounting.AnnualEnergyUsage.ToString(), _roundingHash.Item("annual_energy_usage"))
                            Case "annual_demand_charges"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.AnnualDemandCharges.ToString(), _roundingHash.Item("annual_demand_charges"))
                            Case "total_annual_energy_cost"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.TotalAnnualEnergyCost.ToString(), _roundingHash.Item("total_annual_energy_cost"))
                            Case "annual_savings"
                                Dim annual_savings As Double
                                Try 'color the text red if negative sum, green if positive and black if 0'
                                    ' Savings come from cost_analysis_obj.AccountingInfo and not
                                    ' from the asset's Accounting, like the capital recovery,
                                    ' payback and interest fields below.
                                    annual_savings = cost_analysis_obj.AccountingInfo.AnnualSavings
                                    ' The color follows the sign: 150 gives green, 0 gives black
                                    ' and -20 gives red.
                                    If annual_savings > 0 Then
                                        ctrl.ForeColor = Color.Green
                                    ElseIf annual_savings = 0 Then
                                        ctrl.ForeColor = Color.Black
                                    ElseIf annual_savings < 0 Then
                                        ctrl.ForeColor = Color.Red
                                    End If
                                Catch ex As Exception
                                    ctrl.Text = annual_savings 'at least display the value and ignore the error'
                                End Try
                                ' The formatted currency is written after the coloring, so the
                                ' color and the text both come from the same annual_savings value.
                                ctrl.Text = FormatCurrency(annual_savings.ToString(), _roundingHash.Item("annual_savings"))


                            Case "total_cost"
                                ctrl.Text = FormatCurrency(cost_analysis_asset.Accounting.TotalCost.ToString(), _roundingHash.Item("total_cost"))
                            Case "capital_recovery"
                                ' Capital recovery and simple payback are shown as rounded
                                ' numbers, not as currency.
                                ctrl.Text = FormatNumber(cost_analysis_obj.AccountingInfo.CapitalRecovery.ToString(), _roundingHash.Item("capital_recovery"))
                            Case "simple_payback"
                                ctrl.Text = FormatNumber(cost_analysis_obj.AccountingInfo.SimplePayback.ToString(), _roundingHash.Item("simple_payback"))
                            Case "interest_rate"
                                ctrl.Text = FormatPercent(cost_analysis_obj.AccountingInfo.InterestRate.ToString())

                        End Select

                        'check for not a number values
                        CheckForNonCalculatableValues(ctrl.Text)

                    Catch ex As Exception

                    End Try
                Next
                ' The loop has finished. Any exception thrown per control, including one from the
                ' non-calculatable value check, was already swallowed inside the loop.
                was_successful = True
            Catch ex As Exception
                was_successful = False

            End Try

            Return was_successful
        End Function
        ''' <summary>
        ''' Runs on every tab change and works out which tab was chosen from its Name. The
        ''' WaitCursor object is created before any work and disposed in Finally, so it is released
        ''' even when a refresh throws. With no Catch block, such an exception still propagates to
        ''' the caller.
        ''' </summary>
        Private Sub tc_MotorReplacementTabControl_Selected(sender As Object, e As TabControlEventArgs) Handles tc_MotorReplacementTabControl.Selected
            Dim WC As New WaitCursor
            Try

            ' The asset information tab and any tab whose name is not listed do nothing here.
            Select Case tc_MotorReplacementTabControl.SelectedTab.Name
                Case "tp_assetInformation"

                Case "tp_replacementMotor"
                    ' The copy and refresh happen only on the first visit. The flag is set after
                    ' both steps, so if either one throws, the flag stays False and the next
                    ' selection tries again. Later visits keep any estimates the user has edited.
                    If _replacementTabHasBeenClicked = False Then
                        CopyInitialMeasuredValuesToEstimated()
                        refreshReplacementMotorTab(False)
                        _replacementTabHasBeenClicked = True
                    End If


                Case "tp_costanalysis"

                    'run the calculations to refresh the values (measure and estimated values are passed thru)
                    RunCostAnalysisCalculations() 'this just runs the analysis code, the actual values will be refreshed below'

                    ' Must come after RunCostAnalysisCalculations, so that the tab shows results
                    ' from the current measured and estimated values.
                    refreshCostAnalysisTab()
                Case "tp_energyValues"
                    ' No calculation runs here, so this tab shows the results of the last cost
                    ' analysis run.
                    refreshEnergyValuesTab()
                Case Else

            End Select

            Finally
            WC.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' With is_loaded False, the nameplate info panel is refreshed as well. Both nameplate
        ''' panels and the measured panel are then refreshed from _EAsset.
        ''' </summary>
        Public Sub refreshAssetInformationTab(Optional is_loaded As Boolean = False)
            If is_loaded = False Then
                refreshNameplateFields(_EAsset, pnlExistingNameplateInfo)
            End If
            refreshNameplateFields(_EAsset, pnlExisitngNameplate)
            refreshMeasuredFields(_EAsset, pnlExistingMeasured)
            ' Called last because it takes both the nameplate panel and the measured panel, which
            ' must already hold the refreshed values.
            ConditionalFormating_MeasuredEstimatedColumns(pnlExisitngNameplate, pnlExistingMeasured)
        End Sub


    End Class


End Namespace
