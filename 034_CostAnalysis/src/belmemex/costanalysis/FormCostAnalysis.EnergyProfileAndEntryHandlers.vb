' Handles the cost analysis form's stored energy prices, the warning colors on measured and
' estimated values, and the Enter and Leave handlers of its text boxes. SaveEnergyProfile copies
' the existing and replacement assets' energy profiles into one preferences row per status and
' saves the preferences. LoadEnergyPrices later reads those rows back into the assets' profiles.
' The text box handlers strip percent signs and validate input through TextBoxHandlerHelper. They
' then store the number with setValue, keyed by the parent panel's Tag and the box's Tag, rerun
' the matching calculations and refresh a tab. CAO and the _EAsset and _RAsset fields are shared
' between them, and the reset button re-points _EAsset after reloading the existing asset.
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Namespace belmemex.costanalysis
Partial Class FormCostAnalysis
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Compares the text with the current-culture strings of NaN and the two infinities. On a match
    ''' it overwrites the caller's variable, passed ByRef, with the translated "N/C" and returns
    ''' True, so the caller displays that marker instead of a number. Any other text, including an
    ''' empty string, is left as it was and gives False.
    ''' </summary>
    Private Function CheckForNonCalculatableValues(ByRef incoming_value As String) As Boolean
        Try
            Dim found As Boolean = False
            Select Case incoming_value
                Case Double.NaN.ToString
                    found = True
                Case Double.NegativeInfinity.ToString
                    found = True
                Case Double.PositiveInfinity.ToString
                    found = True

            End Select
            'if non real value
            If found Then
                incoming_value = MultiLang.Translate("N/C")
                Return True
            End If
            Return False
        Catch ex As Exception

        End Try
    End Function



    ''' <summary>
    ''' Colors each control in the measured or estimated panel by comparing the asset's measured
    ''' value with its nameplate rating. A value above nameplate times service factor turns
    ''' OrangeRed. A value above nameplate but within that allowance turns Yellow, and anything else
    ''' gets the base color c. Example: nameplate OutputShaftHP 10 and service factor 1.15 give a
    ''' limit of 11.5. A measured 12 is OrangeRed, 11 is Yellow, and 9 gets the base color.
    ''' </summary>
    Public Sub ConditionalFormating_MeasuredEstimatedColumns(pnl_nameplate As Panel, pnl_estimated As Panel)
        Try
            Dim c As Color


            Dim ce_asset As CostAnalysisAsset = Nothing
            Dim ce_assetVals As AssetValues = Nothing
            ' Fills ce_asset by reference from the panel Tag. The service factor on the next lines
            ' is read from it, so an exception there ends the method through the outer Catch with
            ' no control recolored.
            GetAssetAndAssetValsMappedToTablenameRefs(CStr(pnl_estimated.Tag), ce_asset, ce_assetVals)

            Dim nameplate_val As Double = Nothing
            Dim est_val As Double = Nothing
            Dim serviceFactor As Double = ce_asset.Asset.NameplateValues.ServiceFactor
            Dim estimatedTag As String = CStr(pnl_estimated.Tag)
            ' Each child is matched by its own Tag. The inner Try means a failure on one control
            ' skips only that control and the loop goes on.
            For Each cItem As Control In pnl_estimated.Controls

                'Set color for associated control (nameplate or replacement)

                If estimatedTag.Equals("existingMeasured") Then
                    c = _defaultNoEditColor
                ElseIf estimatedTag.Equals("replacementEstimated") Then
                    c = _defaultNoEditColor
                End If

                Try
                    Select Case CStr(cItem.Tag)
                        ' Voltage gets no range check, only the base color: no-edit on the
                        ' existingMeasured panel and the estimate color on any other panel.
                        Case "voltage"
                            If estimatedTag.Equals("existingMeasured") Then
                                c = _defaultNoEditColor
                            Else
                                c = _defaultESTColor
                            End If
                            cItem.BackColor = c
                        Case "output_shaft_hp"
                            nameplate_val = ce_asset.Asset.NameplateValues.OutputShaftHP * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.OutputShaftHP
                            est_val = ce_asset.Asset.MeasuredValues.OutputShaftHP
                            If estimatedTag.Equals("existingMeasured") Then
                                c = _defaultNoEditColor
                            Else
                                c = _defaultESTColor
                            End If

                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > low_val Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If
                        Case "full_load_shaft_output_kw"
                            nameplate_val = ce_asset.Asset.NameplateValues.FullLoadShaftOutput * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.FullLoadShaftOutput
                            est_val = ce_asset.Asset.MeasuredValues.FullLoadShaftOutput
                            If estimatedTag.Equals("existingMeasured") Then
                                c = _defaultNoEditColor
                            Else
                                c = _defaultESTColor
                            End If

                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > low_val Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If
                        Case "total_input_kw"
                            nameplate_val = ce_asset.Asset.NameplateValues.TotalInputKW * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.TotalInputKW
                            est_val = ce_asset.Asset.MeasuredValues.TotalInputKW

                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > low_val Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If
                        Case "current_fla"
                            nameplate_val = ce_asset.Asset.NameplateValues.CurrentFLA * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.CurrentFLA
                            est_val = ce_asset.Asset.MeasuredValues.CurrentFLA

                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > low_val Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If
                        Case "perc_full_load"
                            ' The rating here is full load itself, 1 (100 %): the nameplate's own percent stays 0.
                            nameplate_val = 1 * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.PercentFullLoad
                            est_val = ce_asset.Asset.MeasuredValues.PercentFullLoad
                            ' With full load as 1, the limit is the service factor itself.
                            ' Example: service factor 1.15 makes a measured 1.2 OrangeRed, 1.1
                            ' Yellow and 0.9 the base color.
                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > 1 Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If

                        Case "torque"
                            nameplate_val = ce_asset.Asset.NameplateValues.Torque * serviceFactor
                            Dim low_val As Double = ce_asset.Asset.NameplateValues.Torque
                            est_val = ce_asset.Asset.MeasuredValues.Torque

                            If est_val > nameplate_val Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed
                            ElseIf est_val <= nameplate_val And est_val > low_val Then
                                cItem.BackColor = System.Drawing.Color.Yellow
                            Else
                                cItem.BackColor = c
                            End If

                        Case "power_factor"
                            est_val = ce_asset.Asset.MeasuredValues.PowerFactor
                            ' A power factor is only flagged when it falls outside -1 to 1. There
                            ' is no service-factor band for it.
                            If est_val > 1 Or est_val < -1 Then
                                cItem.BackColor = System.Drawing.Color.OrangeRed 'for PF results
                            Else
                                cItem.BackColor = c
                            End If

                        Case "speed"
                            est_val = ce_asset.Asset.MeasuredValues.Speed
                            ' A speed of zero or below is flagged OrangeRed. Otherwise the base
                            ' color depends on which panel the control sits in.
                            If est_val <= 0 Then
                                c = System.Drawing.Color.OrangeRed
                            Else
                                If estimatedTag.Equals("existingMeasured") Then
                                    c = _defaultESTColor
                                Else
                                    c = _defaultNoEditColor
                                End If
                            End If
                            cItem.BackColor = c
                        Case Else
                            ' Controls with any other tag just take the current c.
                            cItem.BackColor = c
                    End Select
                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads Tag and Text through late binding on the Object sender. Returns True only for the four
    ''' percent-type tags, and for those it removes every "%" from the box text in place, so "6.00%"
    ''' becomes "6.00" before numeric parsing. Other boxes keep their text and give False.
    ''' </summary>
    Private Function CheckForPercent(ByVal sender As Object) As Boolean
        Try
            Dim i As Boolean = False
            Dim t = sender.tag
            Select Case t
                Case "perc_full_load", "efficiency", "interest_rate", "discount"
                    i = True
            End Select
            If i Then
                If sender.Text.ToString().Contains("%") Then
                    sender.text = sender.Text.ToString().Replace("%", "").Trim
                End If
            End If
            Return i
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Upserts one preferences row for 'existing' and one for 'replacement', filled from _EAsset
    ''' and _RAsset. It makes sure a 'default' row exists, commits all row states, then calls
    ''' ui.SavePreferences and reports success. Any exception on the way shows the save error
    ''' message instead of the success message.
    ''' </summary>
    Public Sub SaveEnergyProfile()
        Try
            Dim prefs As AgentPreferences = ui.AgentPreferences
            Dim energyProf As AgentPreferences.EnergyProfileRow()

            ' Attempt to find row with 'existing' Asset type energy prices.  If one does not exist then we add a new one wihtout Accepting Changes
            Dim mr_en_prof As AgentPreferences.EnergyProfileRow
            Dim upper_mr_en_prof_exists As Boolean = False

            ' Only the first row matching the status filter is updated. Any further rows with the
            ' same status are left as they are.
            energyProf = prefs.EnergyProfile.Select("AssetTypeStatus ='existing'")
            If energyProf.Length > 0 Then
                mr_en_prof = energyProf(0)
                upper_mr_en_prof_exists = True
            Else
                ' NewRow builds a detached row with the table's columns. It only becomes part of
                ' the table through Rows.Add after its fields are filled.
                mr_en_prof = prefs.EnergyProfile.NewRow()
            End If
            With mr_en_prof
                .HoursPerDay = _EAsset.EnergyProfile.HoursDay
                .DaysPerYear = _EAsset.EnergyProfile.DaysYear
                .EnergyPrice = _EAsset.EnergyProfile.EnergyPrice
                .MonthlyDemand = _EAsset.EnergyProfile.MonthlyDemand
                .PeakDemandMonths = _EAsset.EnergyProfile.PeakDemandMonths
                .AssetTypeStatus = "existing"
            End With
            ' A found row is already in the table and only has its edits accepted. A new row must
            ' still be added.
            If upper_mr_en_prof_exists Then
                mr_en_prof.AcceptChanges()
            Else
                prefs.EnergyProfile.Rows.Add(mr_en_prof)
            End If


            ' Attempt to find row with 'replacement' Asset type energy prices.  If one does not exist then we add a new one wihtout Accepting Changes
            Dim er_en_prof As AgentPreferences.EnergyProfileRow
            Dim upper_er_en_prof_exists As Boolean = False

            ' The 'replacement' row follows the same find-or-create steps, filled from _RAsset.
            energyProf = prefs.EnergyProfile.Select("AssetTypeStatus ='replacement'")
            If energyProf.Length > 0 Then
                er_en_prof = energyProf(0)
                upper_er_en_prof_exists = True
            Else
                er_en_prof = prefs.EnergyProfile.NewRow()
                upper_er_en_prof_exists = False
            End If

            With er_en_prof
                .HoursPerDay = _RAsset.EnergyProfile.HoursDay
                .DaysPerYear = _RAsset.EnergyProfile.DaysYear
                .EnergyPrice = _RAsset.EnergyProfile.EnergyPrice
                .MonthlyDemand = _RAsset.EnergyProfile.MonthlyDemand
                .PeakDemandMonths = _RAsset.EnergyProfile.PeakDemandMonths
                .AssetTypeStatus = "replacement"
            End With
            If upper_er_en_prof_exists Then
                er_en_prof.AcceptChanges()
            Else
                prefs.EnergyProfile.Rows.Add(er_en_prof)
            End If


            ' Attempt to find row with 'default' Asset type energy prices.  If one does not exist then we add a new one wihtout Accepting Changes
            ' We do not update values for 'default' with this dialog.  We only keep the 'default' row to keep data compatibility with legacy code
            energyProf = prefs.EnergyProfile.Select("AssetTypeStatus ='default'")
            ' The 'default' row is added with only its status set. It still counts toward the three-row
            ' minimum that LoadEnergyPrices checks before loading anything.
            If energyProf.Length = 0 Then
                ' The er_en_prof variable is reused for the 'default' row. The replacement row was
                ' already added to the table, so nothing is lost.
                er_en_prof = prefs.EnergyProfile.NewRow()
                er_en_prof.AssetTypeStatus = "default"
                prefs.EnergyProfile.Rows.Add(er_en_prof)
            End If

            ' Commits every pending row state in the preferences before ui.SavePreferences is
            ' asked to write them.
            prefs.AcceptChanges()

            ui.SavePreferences()

            MessageBox.Show(MultiLang.Translate("Energy profile was saved successfully"), MultiLang.Translate("Save Successful"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not save the specified energy price to the file."), MultiLang.Translate("File Save Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' This function sets the Existing Asset Energy Profile, and Replacement Asset Energy Profile
    ''' </summary>
    ''' <remarks>
    ''' ext_energy_profile would represent the EnergyProfile portion of the Existing Asset object
    ''' rep_energy_profile would represent the EnergyProfile portion of the Replacement Asset object
    ''' </remarks>
    Private Sub LoadEnergyPrices(ByVal ext_energy_profile As EnergyProfile, ByVal rep_energy_profile As EnergyProfile)
        ' Overwrites both profiles passed in with the stored 'existing' and 'replacement' rows.
        ' When the table holds fewer than three rows of any status, nothing is changed and no
        ' message is shown. Any exception while reading shows the retrieval error.
        Try
            Dim prefs As AgentPreferences = ui.AgentPreferences
            ' The check counts rows of any status, not one per status, so which rows are present
            ' is decided only by the Select calls below.
            If prefs.EnergyProfile.Rows.Count >= 3 Then
                Dim energyProf As AgentPreferences.EnergyProfileRow()

                energyProf = prefs.EnergyProfile.Select("AssetTypeStatus = 'existing'")
                Dim mr_en_prof As AgentPreferences.EnergyProfileRow
                If energyProf.Length > 0 Then
                    mr_en_prof = energyProf(0)
                Else
                    mr_en_prof = prefs.EnergyProfile.NewRow()
                End If

                If Not mr_en_prof Is Nothing Then
                    'Retrieve the 'Existing' energy prices stored in PrOW app data
                    ext_energy_profile.EnergyPrice = MultiLang.ParseNumberToInvariantCulture(mr_en_prof.EnergyPrice)
                    ext_energy_profile.MonthlyDemand = MultiLang.ParseNumberToInvariantCulture(mr_en_prof.MonthlyDemand)
                    ext_energy_profile.PeakDemandMonths = MultiLang.ParseNumberToInvariantCulture(mr_en_prof.PeakDemandMonths)
                    ext_energy_profile.HoursDay = mr_en_prof.HoursPerDay
                    ext_energy_profile.DaysYear = mr_en_prof.DaysPerYear

                Else
                    ' Fallback values for the 'Existing' energy prices
                    ext_energy_profile.EnergyPrice = 0.1
                    ext_energy_profile.MonthlyDemand = 1
                    ext_energy_profile.PeakDemandMonths = 12
                    ext_energy_profile.HoursDay = 24
                    ext_energy_profile.DaysYear = 365
                End If


                ' The replacement row is read the same way into rep_energy_profile, with its own
                ' fallback price.
                energyProf = prefs.EnergyProfile.Select("AssetTypeStatus = 'replacement'")
                Dim l_mr_en_prof As AgentPreferences.EnergyProfileRow
                If energyProf.Length > 0 Then
                    l_mr_en_prof = energyProf(0)
                Else
                    l_mr_en_prof = prefs.EnergyProfile.NewRow()
                End If

                If Not l_mr_en_prof Is Nothing Then
                    'Retrieve the 'Replacement' energy prices stored in PrOW app data
                    rep_energy_profile.EnergyPrice = MultiLang.ParseNumberToInvariantCulture(l_mr_en_prof.EnergyPrice)
                    rep_energy_profile.MonthlyDemand = MultiLang.ParseNumberToInvariantCulture(l_mr_en_prof.MonthlyDemand)
                    rep_energy_profile.PeakDemandMonths = MultiLang.ParseNumberToInvariantCulture(l_mr_en_prof.PeakDemandMonths)
                    rep_energy_profile.HoursDay = l_mr_en_prof.HoursPerDay
                    rep_energy_profile.DaysYear = l_mr_en_prof.DaysPerYear

                Else
                    ' Fallback values for the 'Replacement' energy prices
                    rep_energy_profile.EnergyPrice = 0.5
                    rep_energy_profile.MonthlyDemand = 1
                    rep_energy_profile.PeakDemandMonths = 12
                    rep_energy_profile.HoursDay = 24
                    rep_energy_profile.DaysYear = 365
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not retrieve energy price"), MultiLang.Translate("File Retrieval Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks HandleMissingData whether to go on. Whatever it returns, the existing asset in CAO then
    ''' gets its nameplate and startup calculations and the asset information tab is refreshed. Only
    ''' when HandleMissingData returns False and cancel_exits is True is the form closed and
    ''' disposed.
    ''' </summary>
    Public Sub HandleExistingNameplateMissingData(ByRef cost_analysis_obj As CostAnalysisAsset, asset_uuid As String, Optional cancel_exits As Boolean = True)
        Dim proceed As Boolean = HandleMissingData(cost_analysis_obj.Asset, asset_uuid)

        'run calcs and refresh 
        CAO.ExistingAsset.Asset.RunNameplateCalculations()
        CAO.ExistingAsset.Asset.RunStartupCalculations(-1)
        refreshAssetInformationTab(True)

        If Not proceed And cancel_exits Then
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Gives the replacement motor the existing motor's nameplate frequency, in both its nameplate
    ''' and measured values, so both motors are calculated at the same frequency.
    ''' </summary>
    Public Sub SetFrequencyForReplacementMotor()
        _RAsset.Asset.NameplateValues.Frequency = _EAsset.Asset.NameplateValues.Frequency
        _RAsset.Asset.MeasuredValues.Frequency = _EAsset.Asset.NameplateValues.Frequency
    End Sub


    Private Sub handler_AssetInformation_Keydown(sender As Object, e As KeyEventArgs)
        ' Enter moves focus to the next tab-stop control, searching nested containers without
        ' wrapping. Marking the key handled stops the box from processing it further.
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(ActiveControl, True, True, True, False)
            e.Handled = True
        End If
    End Sub

    Private Sub handler_AssetInformation_Leave(sender As Object, e As EventArgs)
        ' Leaving an asset information box passes it to AssetInformationTBoxAction.
        AssetInformationTBoxAction(sender, False)
    End Sub

    'Energy Values
    Private Sub btnLoadDefaultEnergyProfile_Click(sender As Object, e As EventArgs) Handles btnLoadDefaultEnergyProfile.Click
        ' Replaces both assets' energy profiles with the saved preference rows, then redraws the
        ' energy tab. With fewer than three stored rows the tab is redrawn with the profiles
        ' unchanged.
        LoadEnergyPrices(CAO.ExistingAsset.EnergyProfile, CAO.ReplacementAsset.EnergyProfile)
        refreshEnergyValuesTab()
    End Sub

    Private Sub btn_SaveEnergyPrices_Click(sender As Object, e As EventArgs) Handles btn_SaveEnergyPrices.Click
        SaveEnergyProfile()
    End Sub

    Private Sub btnResetAssetInfo_Click(sender As Object, e As EventArgs) Handles btnResetAssetInfo.Click
        ' The wait cursor covers only the reload and the frequency copy. It is disposed before the
        ' missing-data handling, which may show its own UI.
        Dim wc As New WaitCursor
        ' Reloads the existing asset from the dataset using the identifiers kept in the form's
        ' fields. _EAsset is then pointed at CAO.ExistingAsset so that later reads, including the
        ' frequency copy, use the reloaded data.
        TransferDataFromDataset(CAO.ExistingAsset.Asset, _fAssetOrgSite, _fAssetUUID, _fAsDBSite, _fAsTypeCode)
        Me._EAsset = CAO.ExistingAsset

        SetFrequencyForReplacementMotor()

        wc.Dispose()

        ' Passes False for cancel_exits, so a reset never closes the form even when
        ' HandleMissingData returns False.
        HandleExistingNameplateMissingData(CAO.ExistingAsset, _fAssetUUID, False)

        refreshAssetInformationTab(False)
    End Sub


    ''' <summary>
    ''' Enter only moves focus on when the text parses, so invalid input keeps the cursor in the
    ''' box. The key is marked handled either way. This handler does not store the value; the Leave
    ''' handler does when focus moves.
    ''' </summary>
    Private Sub handler_ENERGY_TextBoxes_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim valid_number As Double = 0
            If TextBoxHandlerHelper(sender, valid_number) Then
                SelectNextControl(ActiveControl, True, True, True, False)
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores a valid number into both value sets of the same motor, nameplate and measured or
    ''' estimated, so the two stay equal. Negative numbers are stored as 0: entering -5 in a
    ''' replacementNameplate box writes 0 to replacementNameplate and replacementEstimated. Other
    ''' parent tags store nothing but still refresh the tab.
    ''' </summary>
    Private Sub handler_ENERGY_TextBoxes_Leave(sender As Object, e As EventArgs)
        Dim valid_number As Single
        If TextBoxHandlerHelper(sender, valid_number) Then
            'user input is valid, but... is the number within the established range?
            If valid_number >= 0 Then
                If sender.parent.tag.Equals("existingNameplate") Then
                    setValue("existingNameplate", sender.tag, valid_number)
                    setValue("existingMeasured", sender.tag, valid_number)
                ElseIf sender.parent.tag.Equals("replacementNameplate") Then
                    setValue("replacementNameplate", sender.tag, valid_number)
                    setValue("replacementEstimated", sender.tag, valid_number)
                End If
            Else
                'if value is less than zero, set it to zero
                If sender.parent.tag.Equals("existingNameplate") Then
                    setValue("existingNameplate", sender.tag, 0)
                    setValue("existingMeasured", sender.tag, 0)
                ElseIf sender.parent.tag.Equals("replacementNameplate") Then
                    setValue("replacementNameplate", sender.tag, 0)
                    setValue("replacementEstimated", sender.tag, 0)
                End If
            End If
            refreshEnergyValuesTab()
        Else
            ' Blank text is not marked as an error. Only non-empty text that fails to parse is
            ' passed to handleTextBoxError.
            If Not sender.text.ToString.Trim.Equals("") Then
                handleTextBoxError(sender, True)
            End If
        End If
    End Sub


    Private Sub handler_CostAnalysis_KeyDown(sender As Object, e As KeyEventArgs)
        ' Same Enter behavior as the asset information boxes: move to the next tab stop and
        ' consume the key.
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(ActiveControl, True, True, True, False)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Percent signs are stripped first so percent boxes can parse. The final_cost_motor and
    ''' total_cost boxes get the nameplate color, while every other valid box is marked as user
    ''' input. The number is stored only in the nameplate value set of the panel's motor before the
    ''' cost analysis is recalculated and the tab redrawn.
    ''' </summary>
    Private Sub handler_COSTANALYSIS_Existing_Asset_TextBoxes_Leave(sender As Object, e As EventArgs)
        Dim percent As Boolean = CheckForPercent(sender)
        Dim valid_number As Single
        If TextBoxHandlerHelper(sender, valid_number) Then

            If sender.tag.Equals("final_cost_motor") Or sender.tag.Equals("total_cost") Then
                sender.backcolor = _defaultNPColor
            Else
                sender.backcolor = _tboxBackColor_userInputvalue
            End If

            If sender.parent.tag.Equals("existingNameplate") Then
                setValue("existingNameplate", sender.tag, valid_number)
            ElseIf sender.parent.tag.Equals("replacementNameplate") Then
                setValue("replacementNameplate", sender.tag, valid_number)
            End If

            RunCostAnalysisCalculations()
            refreshCostAnalysisTab()
        Else
            If Not sender.text.ToString.Trim.Equals("") Then
                ' Invalid non-empty text is marked and focus is sent back to the box, so the user
                ' stays on it until the text is corrected or cleared.
                handleTextBoxError(sender, True)
                sender.focus()
            End If
        End If
    End Sub

    Private Sub RunRepAssetCalculations_Click(sender As Object, e As EventArgs) Handles RunRepAssetCalculations.Click
        ' Runs the replacement motor's nameplate calculations before its measured ones, then
        ' refreshes the replacement tab.
        CAO.ReplacementAsset.Asset.RunNameplateCalculations()
        CAO.ReplacementAsset.Asset.RunMeasuredCalculations()

        refreshReplacementAssetTab(False)
    End Sub

    Private Sub btnPrintReport_Click(sender As Object, e As EventArgs) Handles btnPrintReport.Click
        ' Opens the print preview rather than printing directly. Errors show a message, and
        ' Finally restores the cursor whether or not the preview worked.
        Dim wc As New WaitCursor
        Try
            print(True)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in displaying the print preview."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            wc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Prints the cost analysis through the report component (showCostAnaylsisReport), or shows its print preview:
    ''' the existing motor's values as chosen (0 nameplate, 1 measured), the replacement's (0 nameplate, 1 estimated),
    ''' prepared by the signed-in agent.
    ''' </summary>
    Private Sub print(ByVal preview As Boolean)
        Report.showCostAnaylsisReport(CAO, preview, CShort(If(RadioButton1.Checked, 0, 1)), CShort(If(RadioButton3.Checked, 0, 1)), ui.activeSelection.agent.agent_name)
    End Sub

    Private Sub handler_COSTANALYSIS_InterestRate_TextBoxes_KeyDown(sender As Object, e As KeyEventArgs)
        ' Enter on an interest-rate box strips the percent sign, validates the text, reruns only
        ' the payback calculations and redraws the tab before moving focus on. Invalid input keeps
        ' focus, and the key is consumed either way.
        If e.KeyCode = Keys.Enter Then
            CheckForPercent(sender)
            Dim valid_number As Single
            If TextBoxHandlerHelper(sender, valid_number) Then
                CAO.AccountingInfo.RunPaybackCalculations()
                refreshCostAnalysisTab()
                SelectNextControl(ActiveControl, True, True, True, False)
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub handler_COSTANALYSIS_InterestRate_TextBoxes_Leave(sender As Object, e As EventArgs)
        ' The box shows the rate as a percent ("6.00%"): its sign goes before parsing, as in the existing motor's boxes.
        CheckForPercent(sender)
        Dim valid_number As Single
        ' Same steps as the Enter handler without moving focus. Invalid text is left in place with
        ' no error marking, unlike the other Leave handlers.
        If TextBoxHandlerHelper(sender, valid_number) Then
            CAO.AccountingInfo.RunPaybackCalculations()
            refreshCostAnalysisTab()
        End If
    End Sub

End Class

End Namespace
