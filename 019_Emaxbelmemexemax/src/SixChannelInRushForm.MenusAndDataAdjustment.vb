' Menu handlers for the six-channel inrush form: they export chart series to an Excel file, save a
' chart image, print or preview, compose a diagnostic note, toggle chart fill patterns and open
' the display-correction dialog. Which chart a handler works on is chosen by chartRMS.Visible,
' with the RMS chart and its helper when it is shown and the time-domain chart otherwise.
' CorrectDisplayUpdated is the public re-entry point after a correction factor changes. It
' rescales the stored RMS rows and peaks, rebuilds the adjusted raw waveforms from the untouched
' raw samples, redraws the charts and grids, persists the corrected display and marks the active
' test data unsaved.
Option Strict Off
Option Explicit On

Imports ZenroLin
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports System.Math
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports FarPoint.Win.Spread


Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.calibration
Imports Emax.belmemex.emax.calculations

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable

    ''' <summary>
    ''' Fills a new, unshown FpSpread with series 0 to 3 of both the primary and secondary groups of
    ''' the visible chart's helper, then writes it to the chosen file. Unlike the other handlers
    ''' here, an exception is displayed and then rethrown to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim spread As New FarPoint.Win.Spread.FpSpread
            Dim sDialog As New SaveFileDialog()

            sDialog.DefaultExt = "xml"
            sDialog.CheckFileExists = False
            sDialog.InitialDirectory = UI.GetFileSaveLocation()
            sDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            sDialog.Title = Global.belmemex.util.MultiLang.Translate("Save Data")
            ' Suggests a name built from the current time to the second, such as data_ followed by
            ' 14 digits and .xls, so repeated exports seldom collide.
            sDialog.FileName = "data_" + Format(Now, "yyyyMMddHHmmss") + ".xls"
            If (sDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' The save location is updated before the export runs, so it changes even if
                ' SaveExcel later fails.
                UI.UpdateDefaultSaveLocation(sDialog.FileName)

                If (chartRMS.Visible) Then
                    ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spread, _rmsHelper.PrimaryGroupSeriesCollection, 0, 3, _rmsHelper.SecondaryGroupSeriesCollection, 0, 3)
                Else
                    ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spread, _timeDomainHelper.PrimaryGroupSeriesCollection, 0, 3, _timeDomainHelper.SecondaryGroupSeriesCollection, 0, 3)
                End If


                ' A failed write is reported by SaveExcel's False return, not by an exception, so
                ' the user gets the translated message and the handler ends normally.
                If (Not spread.SaveExcel(sDialog.FileName)) Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' The form title becomes the default image name. Only when it holds exactly one '|' is the
    ''' text after it used, trimmed and stripped of illegal path characters; "Inrush | Motor 3"
    ''' gives "Motor 3". Otherwise the full title is passed unchanged.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)
        Dim tmpStr As String

        Try
            tmpStr = Me.Text
            Dim barray() As String = tmpStr.Split("|")

            If (barray.Length = 2) Then
                tmpStr = barray(1).Trim()
                tmpStr = Global.belmemex.util.General.RemoveIllegalFilePaths(tmpStr)
            End If

            '
            ' allow user to save the cart image to disk in .jgp, .png, etc. formats
            '
            If (chartRMS.Visible) Then
                _charting.saveChartToFileDialog(chartRMS, tmpStr)
            Else
                _charting.saveChartToFileDialog(chart, tmpStr)
            End If

        Catch excep As Exception
            Debug.DisplayError(excep, "")
        End Try
    End Sub

    ''' <summary>
    ''' Print and print preview differ only in the argument passed to Print, 0 here and -1 for
    ''' preview.
    ''' </summary>
    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        Print(0)

    End Sub

    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        Print(-1)
    End Sub

    ''' <summary>
    ''' Writes the scale picked in the visible chart's combo into the first row of the chart spec's
    ''' GraphInfo table. The table must already have a row; any error is displayed and swallowed.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Dim dtGraphInfo As DataTable
        Dim combo As ComboBox
        Try
            dtGraphInfo = atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            combo = Nothing
            If (chartRMS.Visible) Then
                combo = cboScaleRMS
            Else
                combo = cboScale
            End If
            ' Index 0 is stored as an empty string, and any other choice stores the selected item
            ' itself.
            If (combo.SelectedIndex = 0) Then
                dtGraphInfo.Rows(0)("Scale") = ""
            Else
                dtGraphInfo.Rows(0)("Scale") = combo.SelectedItem
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Hands a general-note request, tagged with the active test's asset identity, to the component
    ''' registered as "Messaging".
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim compObjflag As Object
        Dim sendObj As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

        Try
            compObjflag = UI.getComponentRef("Messaging")

            sendObj.AssetOrgSite = atd.com.m_AssetOrgSite
            sendObj.MsgTypeId = Diagnostic_Messaging_Id.General_Note
            sendObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            sendObj.TestTypeID = atd.com.m_TestTypeId
            sendObj.AssetName = atd.com.m_AssetName
            sendObj.AssetUUID = atd.com.m_AssetUUID

            ' Late-bound call, allowed by Option Strict Off; if no component is found or it lacks
            ' this method, the resulting exception is caught and displayed below.
            compObjflag.methodInterface("composeDiagnosticMsg", sendObj)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)

        ' Tests whose history has tech_type_id 9 get a notice instead of the dialog.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        Dim dlg As New FormCorrectionsDialog(_refs, Me)

        dlg.SetActiveTestData = atd
        dlg.SetParentForm = Me
        dlg.setUiRef(UI)
        dlg.SetAssemblyLocation = assemblyLocation
        ' FormInitialize runs only after the test data, parent form, UI reference and assembly
        ' location have been set on the dialog.
        dlg.FormInitialize()
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Called after a new display correction factor has been set
    ''' so that the data is re-adjusted and the charts + grids
    ''' are updated here
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CorrectDisplayUpdated()
        ' Order matters: both data sets are adjusted before the charts, grids and probe label are
        ' refreshed, so the displays show the new values. The corrected display is saved and the
        ' data flagged unsaved only after that.
        Try
            '
            ' Since there is a correct display factor for Current and Potential
            ' we need to update only the Potential or Current data when re-displaying
            ' corrected data so we do not mess-up the corrected kW values
            '
            AdjustSixChannelRMSData(atd)
            AdjustSixChannelRawData(atd)
            RefreshChartsAndDataDisplays()
            InitGridDuration()
            PopulateProbeInfo()

            Dim tmp As SaveInRushData = New SaveInRushData(atd)
            tmp.Update_InRush_CorrectedDisplay()

            FormControlSharedMethods.setDataSaved(atd, False)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rescales stored RMS values from the old correction factor to the new one. Each factor is a
    ''' transformer ratio divided by a channel scale factor, and each value is divided by the old
    ''' factor and multiplied by the new one. Example: previous CT 100 and old scale 2 give 50, new
    ''' CT 200 and new scale 2 give 100, so 10 becomes 10 / 50 * 100 = 20.
    ''' </summary>
    Private Sub AdjustSixChannelRMSData(atd As ZenroLin.belmemex.emax.ActiveTestData)

        Dim aScaleFactor As Single
        Dim bScaleFactor As Single

        ' The old factors come from atd.inrush.Channel; any value other than 0, 1 or 2 leaves both
        ' at 0, and the floating division below then yields an infinite or NaN factor instead of
        ' raising.
        Select Case atd.inrush.Channel
            Case 0
                aScaleFactor = atd.inrush.CurrentScaleFactorA
                bScaleFactor = atd.inrush.VoltageScaleFactorA
            Case 1
                aScaleFactor = atd.inrush.CurrentScaleFactorB
                bScaleFactor = atd.inrush.VoltageScaleFactorB
            Case 2
                aScaleFactor = atd.inrush.CurrentScaleFactorC
                bScaleFactor = atd.inrush.VoltageScaleFactorC
        End Select


        ' Computed before any calibration reload, so these reflect the scale factors in effect
        ' before the change.
        Dim oldChannel_aScaleFactor = atd.inrush.PreviousCurrentTransformer / aScaleFactor
        Dim oldChannel_bScaleFactor = atd.inrush.PreviousPotentialTransformer / bScaleFactor


        '
        ' reload the Cal Values for this channel
        '
        Dim probeSettingChanged As Boolean = False
        ' Calibration values are reloaded only when the probe setting differs from the default
        ' one. A failed load is only logged, and the method carries on with whatever scale factors
        ' are present.
        If atd.inrush.ProbeSetting <> atd.com.defProbeSetting Then
            probeSettingChanged = True
        End If

        Dim CalVals As calibration.CalibrationValues = New calibration.CalibrationValues(ReferenceObjects.CreateReferenceObject(UI))
        If probeSettingChanged Then
            If Not CalVals.LoadChangedInrushCalValues(atd.inrush, atd.com) Then
                Debug.Danger("Problem loading the cal values")
            End If
        End If

        Dim selectedChannel_aScaleFactor As Single
        Dim selectedChannel_bScaleFactor As Single

        ' Read after the possible reload, so the new factors use the reloaded calibration for the
        ' selected channel.
        Select Case atd.inrush.SelectedChannel
            Case 0
                selectedChannel_aScaleFactor = atd.inrush.CurrentScaleFactorA
                selectedChannel_bScaleFactor = atd.inrush.VoltageScaleFactorA
            Case 1
                selectedChannel_aScaleFactor = atd.inrush.CurrentScaleFactorB
                selectedChannel_bScaleFactor = atd.inrush.VoltageScaleFactorB
            Case 2
                selectedChannel_aScaleFactor = atd.inrush.CurrentScaleFactorC
                selectedChannel_bScaleFactor = atd.inrush.VoltageScaleFactorC
        End Select
        '
        ' calculate the new corrected factors based on the NEW cal values
        '

        selectedChannel_aScaleFactor = atd.inrush.CurrentTransformer / selectedChannel_aScaleFactor
        selectedChannel_bScaleFactor = atd.inrush.PotentialTransformer / selectedChannel_bScaleFactor

        '1. Adjust the peak amps and the start amps
        atd.inrush.m_PeakAmp = (atd.inrush.m_PeakAmp / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor
        atd.inrush.StartAmp = (atd.inrush.StartAmp / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor

        '2. adjust Main channel SixChannelRmsData
        Try
            With atd.inrush

                ' The bound comes from row 0, so every row must be at least as long.
                For n = 0 To .SixChannelRmsData(0).Length - 1
                    ' Odd rows 1, 3 and 5 hold current and take the current factor; even rows 0, 2
                    ' and 4 hold voltage and take the voltage factor, matching the channel layout
                    ' in the raw-data method.
                    .SixChannelRmsData(1)(n) = (.SixChannelRmsData(1)(n) / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor
                    .SixChannelRmsData(3)(n) = (.SixChannelRmsData(3)(n) / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor
                    .SixChannelRmsData(5)(n) = (.SixChannelRmsData(5)(n) / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor

                    .SixChannelRmsData(0)(n) = (.SixChannelRmsData(0)(n) / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor
                    .SixChannelRmsData(2)(n) = (.SixChannelRmsData(2)(n) / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor
                    .SixChannelRmsData(4)(n) = (.SixChannelRmsData(4)(n) / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor

                Next
                ' The stored channel peaks follow the same odd-current, even-voltage split, so
                ' they stay consistent with the rescaled rows.
                .AdjustedChannelPeaks(1).Value = (.AdjustedChannelPeaks(1).Value / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor
                .AdjustedChannelPeaks(3).Value = (.AdjustedChannelPeaks(3).Value / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor
                .AdjustedChannelPeaks(5).Value = (.AdjustedChannelPeaks(5).Value / oldChannel_aScaleFactor) * selectedChannel_aScaleFactor

                .AdjustedChannelPeaks(0).Value = (.AdjustedChannelPeaks(0).Value / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor
                .AdjustedChannelPeaks(2).Value = (.AdjustedChannelPeaks(2).Value / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor
                .AdjustedChannelPeaks(4).Value = (.AdjustedChannelPeaks(4).Value / oldChannel_bScaleFactor) * selectedChannel_bScaleFactor
            End With

        Catch ex As Exception
            ' An exception part way through, such as a row shorter than row 0, leaves the rows and
            ' peaks already handled rescaled and the rest unchanged.
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds each adjusted waveform from the raw samples rather than rescaling the adjusted
    ''' values, so repeated corrections do not compound. Each row uses its own channel's scale
    ''' factor: voltage rows use the potential transformer and current rows the current transformer.
    ''' </summary>
    Private Sub AdjustSixChannelRawData(atd As ZenroLin.belmemex.emax.ActiveTestData)
        Try


            Dim powerType As Integer
            ' The power type is fetched once; type 1 gets a plain scaled value, and every other
            ' type also gets the channel offset, scaled the same way.
            powerType = inrushCalcs.GetPowerType(atd)

            With atd.inrush

                For n = 0 To atd.inrush.SixChannelRawData(0).Length - 1

                    If powerType = 1 Then

                        ' A zero scale factor skips that row, which keeps its previous adjusted
                        ' samples instead of dividing by zero.
                        If .VoltageScaleFactorA <> 0 Then ' main v
                            .AdjustedRawDataSixChannel(0)(n) = (.SixChannelRawData(0)(n) * .PotentialTransformer) / (.VoltageScaleFactorA)
                        End If

                        If .CurrentScaleFactorA <> 0 Then ' main c
                            .AdjustedRawDataSixChannel(1)(n) = (.SixChannelRawData(1)(n) * .CurrentTransformer) / (.CurrentScaleFactorA)
                        End If

                        If .VoltageScaleFactorB <> 0 Then ' custom v1
                            .AdjustedRawDataSixChannel(2)(n) = (.SixChannelRawData(2)(n) * .PotentialTransformer) / (.VoltageScaleFactorB)
                        End If

                        If .CurrentScaleFactorB <> 0 Then ' custom c1
                            .AdjustedRawDataSixChannel(3)(n) = (.SixChannelRawData(3)(n) * .CurrentTransformer) / (.CurrentScaleFactorB)
                        End If

                        If .VoltageScaleFactorC <> 0 Then ' custom v2
                            .AdjustedRawDataSixChannel(4)(n) = (.SixChannelRawData(4)(n) * .PotentialTransformer) / (.VoltageScaleFactorC)
                        End If

                        If .CurrentScaleFactorC <> 0 Then 'custom c2
                            .AdjustedRawDataSixChannel(5)(n) = (.SixChannelRawData(5)(n) * .CurrentTransformer) / (.CurrentScaleFactorC)
                        End If

                    Else

                        If .VoltageScaleFactorA <> 0 Then ' main v
                            ' Equivalent to (raw + offset) * PT / scale. Example: raw 0.5, offset
                            ' 0.1, PT 100, scale 2 gives 25 + 5 = 30.
                            .AdjustedRawDataSixChannel(0)(n) = ((.SixChannelRawData(0)(n) * .PotentialTransformer) / (.VoltageScaleFactorA)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorA)
                        End If

                        If .CurrentScaleFactorA <> 0 Then ' main c
                            .AdjustedRawDataSixChannel(1)(n) = ((.SixChannelRawData(1)(n) * .CurrentTransformer) / (.CurrentScaleFactorA)) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorA)
                        End If

                        If .VoltageScaleFactorB <> 0 Then ' custom v1
                            .AdjustedRawDataSixChannel(2)(n) = ((.SixChannelRawData(2)(n) * .PotentialTransformer) / (.VoltageScaleFactorB)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorB)
                        End If

                        If .CurrentScaleFactorB <> 0 Then ' custom c1
                            .AdjustedRawDataSixChannel(3)(n) = ((.SixChannelRawData(3)(n) * .CurrentTransformer) / (.CurrentScaleFactorB)) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorB)
                        End If

                        If .VoltageScaleFactorC <> 0 Then ' custom v2
                            .AdjustedRawDataSixChannel(4)(n) = ((.SixChannelRawData(4)(n) * .PotentialTransformer) / (.VoltageScaleFactorC)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorC)
                        End If

                        If .CurrentScaleFactorC <> 0 Then 'custom c2
                            .AdjustedRawDataSixChannel(5)(n) = ((.SixChannelRawData(5)(n) * .CurrentTransformer) / (.CurrentScaleFactorC)) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorC)
                        End If

                    End If

                Next


            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    Private Sub PopulateProbeInfo()
        ' Refreshes the probe label, since a correction may have changed the probe setting.
        lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.inrush.ProbeSetting)
    End Sub

    Private Sub changeMenuButtonCheck(menuitem As ToolStripMenuItem)
        ' Flips the item's check state; it does the same work as assigning Not .Checked.
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' The toggled state is applied to series 0 to 3 of the primary and secondary groups of the
    ''' time-domain chart only, and the chart is refreshed to redraw them.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(_showPatternsMenu)

        _charting.SetPatternUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        _charting.SetPatternUse(chart, atd.inrush.Spec.chGroup_Sec, 0, 3, _showPatternsMenu.Checked)


        chart.Refresh()

    End Sub
End Class
