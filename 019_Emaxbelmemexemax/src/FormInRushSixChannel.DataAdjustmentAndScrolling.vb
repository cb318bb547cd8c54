' Rescales captured six-channel inrush data and drives the chart's display options and horizontal
' scrolling. The two adjust methods read transformer ratios and per-phase scale factors from
' atd.inrush and write the results back into it. The RMS path rescales values in place by undoing
' the previous ratio and applying the current one. The raw path instead writes scaled copies into
' a separate adjusted array. The menu, scale and scroll handlers act on the charts and scroll bars
' through _charting, and the scale and scroll handlers do nothing until isFormInitialize is set.
#Region " Imports "

Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp
Imports Emax.belmemex.emax.FileIO.DataConversions
Imports Emax.belmemex.emax.HelperFunctions
Imports Emax.belmemex.emax.HelperFunctions.InRush.Chart

#End Region

Partial Public Class FormInRushSixChannel

    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Fields"

#End Region


    ''' <summary>
    ''' Each stored value was scaled by the previous transformer ratio over the scale factor for
    ''' Channel. Dividing by that ratio and multiplying by the current ratio over the factor for
    ''' SelectedChannel rescales it. Example: previous CT 100 and factor 2 give 50, current CT 200
    ''' and factor 2 give 100, so a stored 10 becomes 10 / 50 * 100 = 20.
    ''' </summary>
    Private Sub AdjustSixChannelRMSData(atd As ActiveTestData)

        Dim idealCurrentScalingFactor As Single
        Dim idealVoltageScalingFactor As Single

        ' Channel values 0, 1 and 2 pick the A, B and C factors; any other value leaves both
        ' factors at zero.
        Select Case atd.inrush.Channel
            Case 0
                idealCurrentScalingFactor = atd.inrush.CurrentScaleFactorA
                idealVoltageScalingFactor = atd.inrush.VoltageScaleFactorA
            Case 1
                idealCurrentScalingFactor = atd.inrush.CurrentScaleFactorB
                idealVoltageScalingFactor = atd.inrush.VoltageScaleFactorB
            Case 2
                idealCurrentScalingFactor = atd.inrush.CurrentScaleFactorC
                idealVoltageScalingFactor = atd.inrush.VoltageScaleFactorC
        End Select
        idealCurrentScalingFactor = atd.inrush.PreviousCurrentTransformer / idealCurrentScalingFactor
        idealVoltageScalingFactor = atd.inrush.PreviousPotentialTransformer / idealVoltageScalingFactor
        ' Changes made to support shift voltage
        Dim isRMSSelected As Boolean = False
        ' Only a probe setting that differs from the default triggers the calibration reload
        ' below.
        If atd.inrush.ProbeSetting <> atd.com.defProbeSetting Then
            isRMSSelected = True
        End If
        '''''''''''''' V3.2.14.74 >>
        Dim calValues As New calibration.CalibrationValues(ReferenceObjects.CreateReferenceObject(UI))
        ' The old factors are read before this load and the new ones after it, so any scale factor
        ' the load changes shows up only in the new ratio.
        If (isRMSSelected = True) Then
            If Not calValues.LoadChangedInrushCalValues(atd.inrush, atd.com) Then Debug.Danger("Problem loading the cal values")
        End If
        '''''''''''''' V3.2.14.74 <<
        Dim currentScalingFactor As Single
        Dim VoltageScalingFactor As Single
        Select Case atd.inrush.SelectedChannel
            Case 0
                currentScalingFactor = atd.inrush.CurrentScaleFactorA
                VoltageScalingFactor = atd.inrush.VoltageScaleFactorA
            Case 1
                currentScalingFactor = atd.inrush.CurrentScaleFactorB
                VoltageScalingFactor = atd.inrush.VoltageScaleFactorB
            Case 2
                currentScalingFactor = atd.inrush.CurrentScaleFactorC
                VoltageScalingFactor = atd.inrush.VoltageScaleFactorC
        End Select
        currentScalingFactor = atd.inrush.CurrentTransformer / currentScalingFactor
        VoltageScalingFactor = atd.inrush.PotentialTransformer / VoltageScalingFactor

        ' The peak and start amps are current values. They are rescaled before the Try, so an
        ' error here is not caught by its handler.
        atd.inrush.m_PeakAmp = atd.inrush.m_PeakAmp / idealCurrentScalingFactor * currentScalingFactor

        atd.inrush.StartAmp = atd.inrush.StartAmp / idealCurrentScalingFactor * currentScalingFactor
        Try
            With atd.inrush
                ' Arrays 1, 3 and 5 hold currents and arrays 0, 2 and 4 hold voltages. The loop
                ' length comes from array 0, so a shorter array throws into the Catch below.
                For index As Integer = 0 To .SixChannelRmsData(0).Length - 1
                    .SixChannelRmsData(1)(index) = .SixChannelRmsData(1)(index) / idealCurrentScalingFactor * currentScalingFactor
                    .SixChannelRmsData(3)(index) = .SixChannelRmsData(3)(index) / idealCurrentScalingFactor * currentScalingFactor
                    .SixChannelRmsData(5)(index) = .SixChannelRmsData(5)(index) / idealCurrentScalingFactor * currentScalingFactor

                    .SixChannelRmsData(0)(index) = .SixChannelRmsData(0)(index) / idealVoltageScalingFactor * VoltageScalingFactor
                    .SixChannelRmsData(2)(index) = .SixChannelRmsData(2)(index) / idealVoltageScalingFactor * VoltageScalingFactor
                    .SixChannelRmsData(4)(index) = .SixChannelRmsData(4)(index) / idealVoltageScalingFactor * VoltageScalingFactor
                Next

                'chs all current and min max table values
                .AdjustedChannelPeaks(1).Value = .AdjustedChannelPeaks(1).Value / idealCurrentScalingFactor * currentScalingFactor
                ' Peak entries 1, 3 and 5 take the current ratio, matching the current RMS arrays.
                .AdjustedChannelPeaks(3).Value = .AdjustedChannelPeaks(3).Value / idealCurrentScalingFactor * currentScalingFactor
                .AdjustedChannelPeaks(5).Value = .AdjustedChannelPeaks(5).Value / idealCurrentScalingFactor * currentScalingFactor

                'All voltage are updated
                .AdjustedChannelPeaks(0).Value = .AdjustedChannelPeaks(0).Value / idealVoltageScalingFactor * VoltageScalingFactor
                ' Together with entry 0 above, six peak entries (0, 2, 4, 6, 7, 8) take the
                ' voltage ratio, three more than there are voltage RMS arrays.
                .AdjustedChannelPeaks(2).Value = .AdjustedChannelPeaks(2).Value / idealVoltageScalingFactor * VoltageScalingFactor
                .AdjustedChannelPeaks(4).Value = .AdjustedChannelPeaks(4).Value / idealVoltageScalingFactor * VoltageScalingFactor
                .AdjustedChannelPeaks(6).Value = .AdjustedChannelPeaks(6).Value / idealVoltageScalingFactor * VoltageScalingFactor
                .AdjustedChannelPeaks(7).Value = .AdjustedChannelPeaks(7).Value / idealVoltageScalingFactor * VoltageScalingFactor
                .AdjustedChannelPeaks(8).Value = .AdjustedChannelPeaks(8).Value / idealVoltageScalingFactor * VoltageScalingFactor
            End With
        Catch ex As Exception
            ' Errors are reported and swallowed, so an exception mid-loop leaves the arrays partly
            ' rescaled.
            Debug.DisplayError(ex, "")
        End Try

    End Sub


    ''' <summary>
    ''' Unlike the RMS path, this one only reads SixChannelRawData and writes into
    ''' AdjustedRawDataSixChannel, so rerunning it with new ratios does not compound earlier
    ''' scaling.
    ''' </summary>
    Private Sub AdjustSixChannelRawData(atd As ActiveTestData)

        Try
            Dim powerType As Integer = inrushCalcs.GetPowerType(atd)


            With atd.inrush
                ' The index range comes from channel 0's length and is applied to all six source
                ' and adjusted arrays.
                For index As Integer = 0 To atd.inrush.SixChannelRawData(0).Length - 1

                    ' Power type 1 scales without offsets; any other type also adds the voltage or
                    ' current offset scaled by the same ratio. Example: raw 0.5, PT 10 and factor
                    ' 2 give 2.5, and with an offset of 0.1 they give 0.5 * 5 + 0.1 * 5 = 3.0.
                    If powerType = 1 Then
                        ' A zero scale factor skips that channel, leaving whatever the adjusted
                        ' array already held at this index.
                        If .VoltageScaleFactorA <> 0 Then _
                            .AdjustedRawDataSixChannel(0)(index) = .SixChannelRawData(0)(index) * .PotentialTransformer / .VoltageScaleFactorA
                        If .CurrentScaleFactorA <> 0 Then _
                            .AdjustedRawDataSixChannel(1)(index) = .SixChannelRawData(1)(index) * .CurrentTransformer / .CurrentScaleFactorA
                        If .VoltageScaleFactorB <> 0 Then _
                            .AdjustedRawDataSixChannel(2)(index) = .SixChannelRawData(2)(index) * .PotentialTransformer / .VoltageScaleFactorB
                        If .CurrentScaleFactorB <> 0 Then _
                            .AdjustedRawDataSixChannel(3)(index) = .SixChannelRawData(3)(index) * .CurrentTransformer / .CurrentScaleFactorB
                        If .VoltageScaleFactorC <> 0 Then _
                            .AdjustedRawDataSixChannel(4)(index) = .SixChannelRawData(4)(index) * .PotentialTransformer / .VoltageScaleFactorC
                        If .CurrentScaleFactorC <> 0 Then _
                            .AdjustedRawDataSixChannel(5)(index) = .SixChannelRawData(5)(index) * .CurrentTransformer / .CurrentScaleFactorC

                    Else
                        If .VoltageScaleFactorA <> 0 Then _
                            .AdjustedRawDataSixChannel(0)(index) = .SixChannelRawData(0)(index) * .PotentialTransformer / .VoltageScaleFactorA + .Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorA
                        If .CurrentScaleFactorA <> 0 Then _
                            .AdjustedRawDataSixChannel(1)(index) = .SixChannelRawData(1)(index) * .CurrentTransformer / .CurrentScaleFactorA + .Current_OffSet * .CurrentTransformer / .CurrentScaleFactorA
                        If .VoltageScaleFactorB <> 0 Then _
                            .AdjustedRawDataSixChannel(2)(index) = .SixChannelRawData(2)(index) * .PotentialTransformer / .VoltageScaleFactorB + .Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorB
                        If .CurrentScaleFactorB <> 0 Then _
                            .AdjustedRawDataSixChannel(3)(index) = .SixChannelRawData(3)(index) * .CurrentTransformer / .CurrentScaleFactorB + .Current_OffSet * .CurrentTransformer / .CurrentScaleFactorB
                        If .VoltageScaleFactorC <> 0 Then _
                            .AdjustedRawDataSixChannel(4)(index) = .SixChannelRawData(4)(index) * .PotentialTransformer / .VoltageScaleFactorC + .Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorC
                        If .CurrentScaleFactorC <> 0 Then _
                            .AdjustedRawDataSixChannel(5)(index) = .SixChannelRawData(5)(index) * .CurrentTransformer / .CurrentScaleFactorC + .Current_OffSet * .CurrentTransformer / .CurrentScaleFactorC

                    End If
                Next

            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Flips the item's check state in place, so the caller can read the new state straight after.
    ''' </summary>
    Private Sub changeMenuButtonCheck(menuitem As Windows.Forms.ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' The check is flipped first so that the new state is applied to both the primary and
    ''' secondary chart groups; Refresh then redraws the chart with it.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(_showPatternsMenu)
        _charting.SetPatternUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        _charting.SetPatternUse(chart, atd.inrush.Spec.chGroup_Sec, 0, 3, _showPatternsMenu.Checked)
        chart.Refresh()
    End Sub

    ''' <summary>
    ''' Works the same way as the patterns handler, but for markers.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(_showMarkersMenu)
        _charting.SetMarkerUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        _charting.SetMarkerUse(chart, atd.inrush.Spec.chGroup_Sec, 0, 3, _showMarkersMenu.Checked)
        chart.Refresh()
    End Sub


    Private Sub cboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScale.SelectedIndexChanged
        If Not isFormInitialize Then Exit Sub
        Dim stepSize As Integer
        Cursor = Windows.Forms.Cursors.WaitCursor
        atd.inrush.Spec.ScaleIndexRaw = sender.SelectedIndex
        ' ScaleIndexRaw is an integer tested as a Boolean: index 0 hides and disables the raw
        ' scroll bar, and any other index shows it.
        If atd.inrush.Spec.ScaleIndexRaw Then
            scrollBarRaw.Enabled = True
            scrollBarRaw.Visible = True
        Else
            scrollBarRaw.Enabled = False
            scrollBarRaw.Visible = False
        End If
        stepSize = 1
        If atd.com.m_Mode = Mode.Monitor Then stepSize = sender.SelectedItem.tag
        ' The new zoom level is applied to the raw chart and its scroll bar around the first X
        ' position of the vertical cursor.
        ChangeZoomLevel(atd.inrush.Spec.ScaleIndexRaw, chart, scrollBarRaw, _verticalCursor.X(0))
        Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub ScrollHChart_ValueChanged(sender As Object, e As EventArgs) Handles scrollBarRaw.ValueChanged
        ScrollBarValueChanged(chart, scrollBarRaw)
    End Sub

    Private Sub ScrollHChartRMS_ValueChanged(sender As Object, e As EventArgs) Handles scrollBarRMS.ValueChanged
        ScrollBarValueChanged(chartRMS, scrollBarRMS)
    End Sub

    ''' <summary>
    ''' Both scroll handlers share this method. It scrolls the X axis against the primary channel
    ''' group of whichever chart it is given.
    ''' </summary>
    Private Sub ScrollBarValueChanged(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef scrollBar As Windows.Forms.HScrollBar)
        If Not isFormInitialize Then Exit Sub
        _charting.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), scrollBar)
    End Sub

End Class
