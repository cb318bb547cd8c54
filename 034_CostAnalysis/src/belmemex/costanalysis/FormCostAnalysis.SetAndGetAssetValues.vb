' Moves cost-analysis values between field names and the form's asset objects. SetAssetVal takes a
' field name and an incoming value, and stores it in one of several places: the asset's nameplate
' identification, a chosen set of asset values, the asset's energy profile or accounting data, or
' the form-wide CAO accounting info. Numeric fields pass through SetValueExt, which looks up each
' field's digit count in _roundingHash and skips writes that would not change the value at that
' precision. getValue works the other way: it resolves a table name to the existing or replacement
' asset (_EAsset or _RAsset) and one of its value sets, then hands the column name to getAssetVal.
Imports belmemex.util

Namespace belmemex.costanalysis

    Partial Public Class FormCostAnalysis
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The caller must pair cost_analysis_asset and asset_values_obj, because numeric motor
        ''' values go to asset_values_obj rather than to the asset's own value sets. Returns True on
        ''' success, and also when property_name matches no case, in which case nothing changes. On
        ''' any exception, such as an incoming value that cannot be converted to Double, the message
        ''' appears in a translated error box and False is returned.
        ''' </summary>
        Private Function SetAssetVal(ByRef cost_analysis_obj As CostAnalysisObject, ByRef cost_analysis_asset As CostAnalysisAsset, ByRef asset_values_obj As AssetValues, ByVal property_name As String, ByVal incoming_value As Object) As Boolean
            Try
                Select Case property_name
                    ' Nameplate identification fields take incoming_value as it is, with no
                    ' rounding check.
                    Case "location"
                        cost_analysis_asset.Asset.NameplateIdentification.Location = incoming_value
                    Case "motor_name"
                        cost_analysis_asset.Asset.NameplateIdentification.MotorName = incoming_value
                    Case "asset_id"
                    Case "asset_UUID"
                        cost_analysis_asset.Asset.NameplateIdentification.AssetUUID = incoming_value
                    Case "circuit"
                        cost_analysis_asset.Asset.NameplateIdentification.Circuit = incoming_value
                    Case "motor_type"
                        cost_analysis_asset.Asset.NameplateIdentification.MotorType = incoming_value
                    Case "manufacturer"
                        cost_analysis_asset.Asset.NameplateIdentification.Manufacturer = incoming_value
                    Case "model_num"
                        cost_analysis_asset.Asset.NameplateIdentification.ModelNumber = incoming_value
                    Case "serial_num"
                        cost_analysis_asset.Asset.NameplateIdentification.SerialNumber = incoming_value
                    Case "enclosure"
                        cost_analysis_asset.Asset.NameplateIdentification.Enclosure = incoming_value
                    Case "insulation"
                        cost_analysis_asset.Asset.NameplateIdentification.Insulation = incoming_value
                    Case "frame"
                        cost_analysis_asset.Asset.NameplateIdentification.Frame = incoming_value
                    Case "voltage"
                        ' Each numeric field below looks up its digit count in _roundingHash under
                        ' the same key as its case, so a new numeric case needs a matching
                        ' rounding entry. incoming_value is converted to Double as it is passed
                        ' into SetValueExt.
                        SetValueExt(asset_values_obj.Voltage, incoming_value, _roundingHash("voltage"))
                    Case "output_shaft_hp"
                        SetValueExt(asset_values_obj.OutputShaftHP, incoming_value, _roundingHash("output_shaft_hp"))
                    Case "service_factor"
                        SetValueExt(asset_values_obj.ServiceFactor, incoming_value, _roundingHash("service_factor"))
                    Case "full_load_shaft_output_kw"
                        SetValueExt(asset_values_obj.FullLoadShaftOutput, incoming_value, _roundingHash("full_load_shaft_output_kw"))
                    Case "total_input_kw"
                        SetValueExt(asset_values_obj.TotalInputKW, incoming_value, _roundingHash("total_input_kw"))
                    Case "current_fla"
                        SetValueExt(asset_values_obj.CurrentFLA, incoming_value, _roundingHash("current_fla"))
                    Case "power_factor"
                        SetValueExt(asset_values_obj.PowerFactor, incoming_value, _roundingHash("power_factor"))
                    Case "speed"
                        SetValueExt(asset_values_obj.Speed, incoming_value, _roundingHash("speed"))
                    Case "synchronous_speed"
                        SetValueExt(asset_values_obj.SynchronousSpeed, incoming_value, _roundingHash("synchronous_speed"))
                    Case "efficiency"
                        SetValueExt(asset_values_obj.Efficiency, incoming_value, _roundingHash("efficiency"))
                    Case "perc_full_load"
                        SetValueExt(asset_values_obj.PercentFullLoad, incoming_value, _roundingHash("perc_full_load"))
                    Case "torque"
                        SetValueExt(asset_values_obj.Torque, incoming_value, _roundingHash("torque"))
                    Case "hours_day"
                        ' Energy profile inputs are stored on the asset itself, whichever value
                        ' set was passed in.
                        SetValueExt(cost_analysis_asset.EnergyProfile.HoursDay, incoming_value, _roundingHash("hours_day"))
                    Case "days_year"
                        SetValueExt(cost_analysis_asset.EnergyProfile.DaysYear, incoming_value, _roundingHash("days_year"))
                    Case "hours_year"
                    Case "energy_price"
                        SetValueExt(cost_analysis_asset.EnergyProfile.EnergyPrice, incoming_value, _roundingHash("energy_price"))
                    Case "monthly_demand"
                        SetValueExt(cost_analysis_asset.EnergyProfile.MonthlyDemand, incoming_value, _roundingHash("monthly_demand"))
                    Case "peak_demand_months"
                        SetValueExt(cost_analysis_asset.EnergyProfile.PeakDemandMonths, incoming_value, _roundingHash("peak_demand_months"))
                    Case "repair_replace"
                        SetValueExt(cost_analysis_asset.Accounting.RepairReplace, incoming_value, _roundingHash("repair_replace"))
                    Case "final_cost_motor"
                        SetValueExt(cost_analysis_asset.Accounting.FinalCostMotor, incoming_value, _roundingHash("final_cost_motor"))
                    Case "discount"
                        SetValueExt(cost_analysis_asset.Accounting.Discount, incoming_value, _roundingHash("discount"))
                    Case "removal_install"
                        SetValueExt(cost_analysis_asset.Accounting.RemoveInstall, incoming_value, _roundingHash("removal_install"))
                    Case "salvage"
                        SetValueExt(cost_analysis_asset.Accounting.Salvage, incoming_value, _roundingHash("salvage"))
                    Case "misc_costs"
                        SetValueExt(cost_analysis_asset.Accounting.MiscCosts, incoming_value, _roundingHash("misc_costs"))
                    Case "annual_energy_usage"
                        SetValueExt(cost_analysis_asset.Accounting.AnnualEnergyUsage, incoming_value, _roundingHash("annual_energy_usage"))
                    Case "annual_demand_charges"
                        SetValueExt(cost_analysis_asset.Accounting.AnnualDemandCharges, incoming_value, _roundingHash("annual_demand_charges"))
                    Case "total_annual_energy_cost"
                        SetValueExt(cost_analysis_asset.Accounting.TotalAnnualEnergyCost, incoming_value, _roundingHash("total_annual_energy_cost"))
                    Case "annual_savings"
                        ' These results are written to the form's CAO AccountingInfo rather than
                        ' to cost_analysis_asset, so the same target is updated whichever asset is
                        ' passed.
                        SetValueExt(CAO.AccountingInfo.AnnualSavings, incoming_value, _roundingHash("annual_savings"))
                    Case "total_cost"
                        SetValueExt(cost_analysis_asset.Accounting.TotalCost, incoming_value, _roundingHash("total_cost"))
                    Case "capital_recovery"
                        SetValueExt(CAO.AccountingInfo.CapitalRecovery, incoming_value, _roundingHash("capital_recovery"))
                    Case "simple_payback"
                        SetValueExt(CAO.AccountingInfo.SimplePayback, incoming_value, _roundingHash("simple_payback"))
                    Case "interest_rate"
                        SetValueExt(CAO.AccountingInfo.InterestRate, incoming_value, _roundingHash("interest_rate"))
                End Select
                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Overwrites object_to_set only when the two values differ once both are formatted to
        ''' round_to decimal places. For round_to 2, a stored 1.2345 and an incoming 1.23 both
        ''' format as "1.23", so the stored 1.2345 keeps its extra precision. An incoming 1.24
        ''' formats differently and replaces it. Because object_to_set is ByRef, the assignment
        ''' reaches the caller's field or property.
        ''' </summary>
        Private Sub SetValueExt(ByRef object_to_set As Double, ByRef value_to_set As Double, round_to As Integer)
            ' FormatNumber rounds both numbers and applies the same grouping to each, so the
            ' strings differ only when the values differ at round_to digits.
            Dim str1 As String = FormatNumber(object_to_set, round_to), str2 As String = FormatNumber(value_to_set, round_to)
            If Not (str1.Equals(str2)) Then
                object_to_set = value_to_set
            End If
        End Sub

        ''' <summary>
        ''' Maps table_name to an asset and one of its value sets, then lets getAssetVal read
        ''' column_name from them together with CAO. Both replacement tables use _RAsset, and
        ''' "replacementEstimated" reads the replacement's MeasuredValues. An unrecognized table
        ''' name returns False, while any exception, for example when the selected asset is Nothing,
        ''' returns Nothing, so callers can receive either.
        ''' </summary>
        Private Function getValue(table_name As String, column_name As String) As Object
            Try
                Dim asset As CostAnalysisAsset = Nothing, values As AssetValues = Nothing

                Select Case table_name
                    Case "existingNameplate"
                        asset = _EAsset
                        values = _EAsset.Asset.NameplateValues
                    Case "existingMeasured"
                        asset = _EAsset
                        values = _EAsset.Asset.MeasuredValues
                    Case "replacementNameplate"
                        asset = _RAsset
                        values = _RAsset.Asset.NameplateValues
                    Case "replacementEstimated"
                        asset = _RAsset
                        values = _RAsset.Asset.MeasuredValues
                    Case Else
                        Return False
                End Select

                Return getAssetVal(CAO, asset, values, column_name)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
