' Event handlers for the cost-analysis form's search panel and asset input boxes, kept in one part
' of the partial FormCostAnalysis class. Text typed into a box is parsed to an invariant-culture
' number, then checked or scaled according to the box's Tag key. It is written with setValue into
' the data object held in the parent container's Tag, and the matching tab is refreshed from that
' data. The replacement-asset path reruns that asset's nameplate and measured calculations before
' refreshing, while the Calculate button reruns the existing asset's nameplate and startup
' calculations. The search path packs each criterion box with its range box into the shared
' _valuesList and hands it to PerformSearch; the range and clear buttons only edit those boxes'
' text.
Imports System.Data.OleDb
Imports belmemex.util
Imports Util
Imports System.Runtime.InteropServices
Imports belmemex.util.data_collection

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits Form

    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and for the one being set, so the
    ''' Checked test makes one selection change refresh the cost analysis tab once rather than
    ''' twice; any exception is swallowed.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles _
                                 RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        Try
            Dim rb As RadioButton = CType(sender, RadioButton)
            If rb.Checked Then
                CA_RadioButtonChanged()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the cost analysis tab, discarding any exception the refresh raises.
    ''' </summary>
    Private Sub CA_RadioButtonChanged()
        Try
            refreshCostAnalysisTab()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With no Handles clause this acts only on controls it is attached to at run time; Enter moves
    ''' focus forward as Tab would, and Handled stops further processing of the key.
    ''' </summary>
    Private Sub handler_ReplacementAsset_Keydown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(ActiveControl, True, True, True, False)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving a replacement-asset box commits its entry without moving focus, since tabToNext
    ''' keeps its default of False.
    ''' </summary>
    Private Sub handler_ReplacementAsset_Leave(sender As Object, e As EventArgs)
        ReplacementAssetTBoxAction(sender)
    End Sub

    Private Sub ClearAssetTabsFields_Click(sender As Object, e As EventArgs) Handles Button4.Click
        clearReplacementMotorTabFields()
    End Sub

    Private Sub btnFindAsset_Click(sender As Object, e As EventArgs) Handles btnFindAsset.Click
        Dim busyCursor As WaitCursor = New WaitCursor
        ' _valuesList is a form-level field, cleared so entries from an earlier search do not
        ' carry over.
        _valuesList.Clear()

        ' Each entry has the same shape: a code string, the criterion box and its range box;
        ' PerformSearch receives the boxes themselves, not their text.
        _valuesList.Add(New Object() {"9", tbox_RepMtr_voltage, tbox_VRange})
        _valuesList.Add(New Object() {"8", tbox_RepMtr_horsePower, tbox_HPRange})
        _valuesList.Add(New Object() {"7", tbox_RepMtr_kilowatts, tbox_KWRange})
        _valuesList.Add(New Object() {"10", tbox_RepMtr_fullLoadAmps, tbox_FLARange})
        _valuesList.Add(New Object() {"13", tbox_RepMtr_speed, tbox_RPMRange})

        PerformSearch(_valuesList, cboxPowerTestOnly.Checked)

        ' Disposing the WaitCursor ends the busy cursor shown since the click began.
        busyCursor.Dispose()
    End Sub

    ''' <summary>
    ''' Each clear button empties one criterion and resets its range box to "0", the same text
    ''' ClearSearchCriteria writes into range boxes.
    ''' </summary>
    Private Sub btn_VoltageClear_Click(sender As Object, e As EventArgs) Handles btn_VoltageClear.Click
        Try
            tbox_RepMtr_voltage.Text = ""
            tbox_VRange.Text = "0"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_HorsepowerClear_Click(sender As Object, e As EventArgs) Handles btn_HorsepowerClear.Click
        tbox_RepMtr_horsePower.Text = ""
        tbox_HPRange.Text = "0"
    End Sub

    Private Sub btn_KilowattsClear_Click(sender As Object, e As EventArgs) Handles btn_KilowattsClear.Click
        tbox_RepMtr_kilowatts.Text = ""
        tbox_KWRange.Text = "0"
    End Sub

    Private Sub btn_FLAClear_Click(sender As Object, e As EventArgs) Handles btn_FLAClear.Click
        tbox_RepMtr_fullLoadAmps.Text = ""
        tbox_FLARange.Text = "0"
    End Sub

    Private Sub btn_SpeedClear_Click(sender As Object, e As EventArgs) Handles btn_SpeedClear.Click
        tbox_RepMtr_speed.Text = ""
        tbox_RPMRange.Text = "0"
    End Sub

    ''' <summary>
    ''' The button's Tag holds its range TextBox, reached through late binding on Object. A parsed
    ''' value below 0 resets to 0, one above 1000 resets to 1000, and otherwise 1 is added: 4 gives
    ''' 5, -3 gives 0, 1200 gives 1000. Text that does not parse is left unchanged.
    ''' </summary>
    Private Sub btnRangeUp_Click(sender As Object, e As EventArgs)
        Try
            Dim tempF As Single
            If Single.TryParse(sender.tag.text, tempF) Then
                If tempF < 0 Then
                    sender.tag.text = 0
                ElseIf tempF > 1000 Then
                    sender.tag.Text = 1000
                Else
                    sender.tag.text = (Single.Parse(sender.tag.text) + 1)
                End If
            End If

            ' The background is set to white whether or not the text parsed.
            sender.tag.backcolor = Color.White
        Catch ex As Exception
            ' If late-bound access throws, the Tag is flagged with handleTextBoxError only when it
            ' really is a TextBox; otherwise the exception is dropped.
            Dim rangeBox As TextBox = TryCast(sender.Tag, TextBox)
            If rangeBox IsNot Nothing Then handleTextBoxError(rangeBox, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of btnRangeUp, except that 0 and below reset to 0: 7 gives 6, 0 stays 0, 1500 gives
    ''' 1000.
    ''' </summary>
    Private Sub btnRangeDown_Click(sender As Object, e As EventArgs)
        Try
            Dim tempF As Single
            If Single.TryParse(sender.tag.text, tempF) Then
                If tempF <= 0 Then
                    sender.tag.text = 0
                ElseIf tempF > 1000 Then
                    sender.tag.Text = 1000
                Else
                    sender.tag.text = (Single.Parse(sender.tag.text) - 1)
                End If
            End If
            sender.tag.backcolor = Color.White
        Catch ex As Exception
            Dim rangeBox As TextBox = TryCast(sender.Tag, TextBox)
            If rangeBox IsNot Nothing Then handleTextBoxError(rangeBox, True)
        End Try
    End Sub

    Private Sub btnClearSearchCriteria_Click(sender As Object, e As EventArgs) Handles btnClearSearchCriteria.Click
        ClearSearchCriteria(pnlSearchCriteria, pnlSearchRangeValues)
    End Sub

    ''' <summary>
    ''' Both containers are reached late-bound through Controls. Criteria boxes get empty text and a
    ''' null Tag; range boxes get "0" and Tag 0. The separate Try blocks let the range boxes reset
    ''' even if the first loop fails, but a failing control ends the rest of its own loop.
    ''' </summary>
    Private Sub ClearSearchCriteria(ByRef containerSearchCriteria As Object, ByRef containerRangeValueCriteria As Object)
        Try
            For Each ctl As Control In containerSearchCriteria.Controls
                ctl.Text = ""
                ctl.Tag = Nothing
            Next
        Catch ex As Exception
        End Try

        Try
            For Each ctl As Control In containerRangeValueCriteria.Controls
                ctl.Text = "0"
                ctl.Tag = 0
            Next
        Catch ex As Exception
        End Try
    End Sub

    '''<summary>Takes the TextBox that sent the message and check for valid input (be that letters or numbers),
    '''<para>If the input is good, its value is stored</para>
    '''</summary>
    '''<param name="sender">The text box that sent the event</param>
    Public Function TextBoxHandlerHelper(ByRef sender As Object, Optional ByRef num As Double = 0) As Boolean
        Try
            ' A parse or cast failure lands in the outer Catch and returns False with nothing
            ' stored.
            num = CType(MultiLang.ParseNumberToInvariantCulture(sender.text), Double)

            If num.GetType().Equals(Type.GetType("System.Double")) Or num.GetType().Equals(Type.GetType("System.Single")) Then

                ' The error mark is cleared before the per-key checks, so a valid entry loses an
                ' earlier highlight; the rejecting branches set a mark again.
                handleTextBoxError(CType(sender, TextBox), False)
                Select Case sender.tag

                    Case "power_factor"
                        Try
                            ' Power factor accepts -1 to 1 and returns straight after storing, so
                            ' a negative value such as -0.8 is kept instead of being clamped to 0
                            ' by the common step below.
                            If sender.tag Is "power_factor" Then
                                If num > 1 Or num < -1 Then
                                    MessageBox.Show(MultiLang.Translate("Power factor must be between -1 and 1"), (MultiLang.Translate("Incorrect Power Factor")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    handleTextBoxCalculationError(CType(sender, TextBox), True) : Return False
                                End If

                                setValue(sender.parent.tag, sender.tag, num)
                                Return True
                            End If
                        Catch ex As Exception
                        End Try

                    Case "efficiency"
                        Try
                            ' Efficiency, discount and interest rate take a percentage from 0 to
                            ' 100 and store a fraction: 85 becomes 0.85, and 0 stays 0.
                            If num <= 100 And num >= 0 Then
                                If num > 0 Then
                                    num = num / 100
                                End If
                            Else
                                handleTextBoxCalculationError(CType(sender, TextBox), True)

                                MessageBox.Show(MultiLang.Translate("You cannot have an efficiency below 0% or over 100%"), (MultiLang.Translate("Incorrect Efficiency")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End If
                        Catch ex As Exception

                        End Try

                    Case "perc_full_load"
                        ' Full-load percentage is scaled the same way but has no upper bound, so
                        ' 150 is stored as 1.5.
                        If num > 0 Then
                            num = num / 100
                        End If

                    Case "peak_demand_months"
                        ' Only the upper limit is checked here; a negative month count falls
                        ' through and is stored as 0 by the common step.
                        If num > 12 Then
                            handleTextBoxCalculationError(CType(sender, TextBox), True)
                            MessageBox.Show(MultiLang.Translate("You cannot exceed 12 peak demand months."), (MultiLang.Translate("Incorrect Number of Peak Demand Months")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Case "synchronous_speed"
                        Try
                            ' Speeds above 3600 need confirmation; answering No returns True with
                            ' nothing stored.
                            If num > 3600 Then
                                Dim dr As DialogResult = MessageBox.Show(MultiLang.Translate("The motor's synchronous speed you have specified exceeds 3600 RPMs.  Would you like to use this speed?"), (MultiLang.Translate("Incorrect Synchronous Speed?")), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If dr = DialogResult.Yes Then
                                    setValue(sender.tag, "speed", num)
                                Else
                                    Return True
                                End If
                            ElseIf num < 0 Then
                                setValue(sender.tag, "speed", 0)
                            End If
                        Catch ex As Exception
                        End Try

                    Case "discount"
                        Try
                            If num <= 100 And num >= 0 Then
                                If num > 0 Then
                                    num = num / 100
                                End If
                            Else
                                ' Unlike efficiency, discount and interest errors use
                                ' handleTextBoxError and put focus back on the box.
                                handleTextBoxError(CType(sender, TextBox), True) : sender.focus()
                                MessageBox.Show(MultiLang.Translate("You cannot have an discount rate below 0% or over 100%"), (MultiLang.Translate("Invalid Discount Rate")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False

                            End If
                        Catch ex As Exception

                        End Try
                    Case "interest_rate"
                        Try
                            If (num <= 100 And num >= 0) Then
                                If num > 0 Then
                                    num = num / 100
                                End If
                            Else
                                handleTextBoxError(CType(sender, TextBox), True) : sender.focus()
                                MessageBox.Show(MultiLang.Translate("You cannot have an interest rate below 0% or over 100%"), (MultiLang.Translate("Invalid Interest Rate")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End If
                        Catch ex As Exception
                        End Try

                End Select

                ' Common step for keys that did not return earlier: negative values are stored as
                ' 0, so -5 months becomes 0.
                If num >= 0 Then
                    setValue(sender.parent.tag, sender.tag, num)
                Else
                    setValue(sender.parent.tag, sender.tag, 0)
                End If
                Return True

            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub ReplacementAssetTBoxAction(sender As Object, Optional tabToNext As Boolean = False)
        Try
            ' The percent flag is read from the raw text before parsing, so a trailing % later
            ' divides the parsed number by 100.
            Dim percent As Boolean = CheckForPercent(sender) 'check for % char
            Dim num As Object = MultiLang.ParseNumberToInvariantCulture(sender.Text)
            If num.GetType().Equals(Type.GetType("System.Double")) Then
                ' Efficiency above 100 is capped before the percent scaling, so a capped value
                ' with the percent flag ends as 100 / 100 = 1.
                TestForEfficiencyOverRange(sender, num)
                If percent Then
                    num = num / 100
                End If

                ' The value is stored before the calculations run, so they read the new input, and
                ' the refresh afterwards shows their results.
                setValue(sender.parent.tag, sender.tag, num)

                CAO.ReplacementAsset.Asset.RunNameplateCalculations()
                CAO.ReplacementAsset.Asset.RunMeasuredCalculations()

                refreshReplacementAssetTab(False)
                If tabToNext Then
                    SelectNextControl(ActiveControl, True, True, True, False)
                End If
            Else
                ' Text that did not parse to a Double is replaced by the currently stored value.
                sender.Text = getValue(sender.parent.tag, sender.tag)

                ' Selecting all lets the user retype at once, skipped when the restored text is
                ' one of the non-calculable values.
                If Not (CheckForNonCalculatableValues(sender.Text)) Then
                    CType(sender, TextBox).SelectAll()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub TestForEfficiencyOverRange(ByRef sender As Object, ByRef nunber As Double)
        If sender.tag Is "efficiency" And nunber > 100 Then
            nunber = 100
        End If
    End Sub

    ''' <summary>
    ''' Same commit sequence as ReplacementAssetTBoxAction for the asset information tab, but no
    ''' calculations are rerun before the refresh.
    ''' </summary>
    Private Sub AssetInformationTBoxAction(sender As Object, Optional tabToNext As Boolean = False)
        Try
            Dim percent As Boolean = CheckForPercent(sender) 'check for % char
            Dim num As Object = MultiLang.ParseNumberToInvariantCulture(sender.Text)
            If num.GetType().Equals(Type.GetType("System.Double")) Then
                TestForEfficiencyOverRange(sender, num)
                If percent Then
                    num = num / 100
                End If

                setValue(sender.parent.tag, sender.tag, num)

                If sender.tag = "efficiency" Then
                End If

                refreshAssetInformationTab(True)
                If tabToNext Then
                    SelectNextControl(ActiveControl, True, True, True, False)
                End If
            Else
                sender.Text = getValue(sender.parent.tag, sender.tag)

                If Not (CheckForNonCalculatableValues(sender.Text)) Then
                    CType(sender, TextBox).SelectAll()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCalculate_Click(sender As Object, e As EventArgs) Handles btnCalculate.Click
        CalculateButtonWasClicked()
    End Sub
    ''' <summary>
    ''' Reruns the existing asset's nameplate calculations, then its startup calculations fed with
    ''' its own measured speed, and refreshes the asset information tab so it shows the results.
    ''' </summary>
    Private Sub CalculateButtonWasClicked()
        CAO.ExistingAsset.Asset.RunNameplateCalculations()
        CAO.ExistingAsset.Asset.RunStartupCalculations(CAO.ExistingAsset.Asset.MeasuredValues.Speed)

        refreshAssetInformationTab(True)
    End Sub

End Class
End Namespace
