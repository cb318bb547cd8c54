' Handles speed changes on the demodulation spectrum form and connects its controls to chart,
' cursor and alarm-grid updates. A requested speed change runs in a fixed order. First it takes a
' copy of the band alarm table. Then SaveTheNewSpeed stores, shows and persists the speed, and
' asset type 1 gets a derived nameplate operating speed. The user is told, the spectrum and
' default band alarms are recalculated, and alarm rows that went missing are restored from the
' copy. The remaining handlers change plot units, zoom, range, cursors and dialogs, all working on
' the shared atd test data and the chart and grid controls.
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Spread.CellType
Imports Belmemex.Emax.EmaxControls
Imports ZenroLin.belmemex.emax.emaxControls
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.charts
Imports Emax.belmemex.emax.ClassModule
Imports belmemex.Emax.EmaxEditDtCodes
Imports belmemex.util

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Applies a speed picked on the spectrum. isPolePass only chooses the wording of the message
    ''' shown to the user; the speed handling is the same either way.
    ''' </summary>
    Private Sub CalculateSpeedChangeRequested(speedToUse As Single, isPolePass As Boolean)
        ' The copy is taken before any recalculation, so it still holds every alarm row as it was
        ' before the speed change. The loop below uses it to restore rows.
        Dim copyBandAlarmsTable = atd.demod.dsBandAlarms.Tables("BandAlarms").Copy
        ' Must run before UpdateOperatingSpeedFromManualSelection, because that method's formula
        ' reads atd.demod.Speed.
        SaveTheNewSpeed(speedToUse)

        UpdateOperatingSpeedFromManualSelection()

        ' Stays True while the nameplate, spectrum and alarm updates below run, and is cleared
        ' only at the end of this method.
        _speedJustUpdated = True
        InitializeNamePlateData()
        Dim speedMsg As String = ""
        ' Asset types 2, 3, 6 and 7 get wording about the current test only; every other type gets
        ' wording about the operating speed.
        Select Case atd.com.m_AssetTypeID
            Case 2, 3, 6, 7
                If isPolePass Then
                    speedMsg = MultiLang.Translate("For this test, the speed has been updated to the speed of the selected Pole Pass peak.")
                Else
                    speedMsg = MultiLang.Translate("For this test, the speed has been updated to the speed of the selected Mechanical peak.")
                End If
            Case Else
                If isPolePass Then
                    speedMsg = MultiLang.Translate("Operating Speed has been adjusted to identify the Pole Pass Speed that was manually selected.")
                Else
                    speedMsg = MultiLang.Translate("Operating Speed has been adjusted to identify the Mechanical Speed that was manually selected.")
                End If
        End Select

        ' When UI.GetAppMode returns 2, a second line is appended warning that the change stays in
        ' the local database.
        If UI.GetAppMode() = 2 Then
            speedMsg &= Environment.NewLine & MultiLang.Translate("This change will only apply to your LOCAL database and will not be upsynced to the network database. If you wish to make this change for future analysis you must make it while connected to the network database (e.g. Field Tester Network, Network Desktop, etc).")
        End If
        InformUser.Info(speedMsg, MultiLang.Translate("Speed changed!"))

        ' this updates demodulation calcs based on new  speed 
        _demodCalculations.CalcSpectrum(False, False, Nothing, False)
        'then update the band alarms & frequency onlypeak speed values
        'to match the current speed update the myNewDefault alarms to acutal alarms.

        RecalculateToOperatingSpeedBandPeaks()

        ' Only the restore step is guarded. A failure here is logged and reported, and the method
        ' still goes on to clear _speedJustUpdated.
        Try
            'dataRow to test to see if we have the row in the actualtable..
            ' if not inport I chose to import from the old table.. its format is correct..

            With copyBandAlarmsTable
                ' Each snapshot row is looked up in actualTable by Ordering_Seq. Only rows with no
                ' match are imported, and they go into both actualTable and BandAlarms. Example:
                ' the snapshot holds sequences 1, 2 and 3 and actualTable holds 1 and 3, so only
                ' row 2 is imported into the two tables.
                Dim myCopyNewDefaults() As DataRow = .Select()
                For idx As Integer = 0 To myCopyNewDefaults.Length - 1
                    ' Ordering_Seq is inserted without quotes, so the filter compares it as a
                    ' plain value.
                    Dim myselectStmt As String = String.Format("Ordering_Seq = {0}", myCopyNewDefaults(idx).Item("Ordering_Seq"))
                    Dim dataRowTester() As DataRow = atd.demod.dsBandAlarms.Tables("actualTable").Select(myselectStmt)
                    If dataRowTester.Length = 0 Then
                        atd.demod.dsBandAlarms.Tables("actualTable").ImportRow(myCopyNewDefaults(idx))
                        atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(myCopyNewDefaults(idx))
                    End If
                Next idx
            End With
            ' Runs after the imports so the grid is rebuilt from the final table contents.
            _bandAlarms.CleanDeletedAlarms()
            SetAlarmGrid()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to update the band alarms"), Nothing, "Error")
        End Try
        _speedJustUpdated = False
    End Sub


    ''' <summary>
    ''' Stores the speed and sets the status: 0 when the speed is positive, 1 when it is zero or
    ''' negative. It then refreshes the cursor grid, writes the change through SaveDemodData, passes
    ''' the speed to UpdateSpeedForAllAtd and marks the test data as not saved.
    ''' </summary>
    Public Sub SaveTheNewSpeed(speed As Single)
        atd.demod.Speed = speed
        If atd.demod.Speed > 0 Then
            atd.demod.Speed_lc_status = 0
        Else
            atd.demod.Speed_lc_status = 1
        End If
        Debug.WriteLine("SaveTheNewSpeed -------")
        Debug.WriteLine("    Speed: " & speed)
        Debug.WriteLine("    Speed_lc_status: " & atd.demod.Speed_lc_status)

        UpdateSpeedOnGui()

        Dim myDB As New SaveDemodData(atd)
        myDB.Update_Demod_SpeedChanged()
        UpdateSpeedForAllAtd(atd.demod.Speed)
        FormControlSharedMethods.setDataSaved(Me.atd, False)
    End Sub

    ''' <summary>
    ''' Shows the speed in the cursor grid. With status 0 the number is formatted with "#.##"; for
    ''' example, 1785.456 becomes "1785.46". That format turns 0 into an empty string, which is why
    ''' zero is written as "0" explicitly.
    ''' </summary>
    Public Sub UpdateSpeedOnGui()
        Debug.WriteLine("UpdateSpeedOnGui :: lc_status: " & atd.demod.Speed_lc_status)
        Dim thespeed As String

        If atd.demod.Speed_lc_status = 0 Then
            If atd.demod.Speed = 0 Then
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = "0"
            Else
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = atd.demod.Speed.ToString("#.##")
            End If
        Else
            ' With any nonzero status, the cell shows the text returned by lookupException(4, ...)
            ' on the "Alert Alarm" component. If that lookup fails, the error is only logged and
            ' the cell keeps its old text.
            Dim LANG_Code As String = ""
            Try
                thespeed = CType(_refs.GetComponentRef("Alert Alarm").lookupException(4, LANG_Code), String)
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = thespeed
            Catch ex As Exception
                Debug.DisplayError(ex, "In FormDemodSpectrum :: UpdateSpeedOnGui")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends the asset's org site, UUID, the new speed as an Integer and the active site code to
    ''' the "pdl" component's editAssetOperatingSpeed.
    ''' </summary>
    Private Sub SaveDemodNameplateOperatingSpeed(ByVal newSpeed As Integer)

        UI.getcomponentref("pdl").editAssetOperatingSpeed(atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, newSpeed, UI.activeSelection.site.site_code)

    End Sub

    ''' <summary>
    ''' Only asset type 1 gets a new operating speed; for all other types this does nothing.
    ''' </summary>
    Private Sub UpdateOperatingSpeedFromManualSelection()
        'we don't ask user to update op speed. we just
        'change the np_poperating_speed with the new calculation. and reset the nameplate data.
        'also we already ask the user if they want to update their alarms to the current speed.
        'so only ask one time.
        'set uses nameplateData partial class shared function to handle this

        'because op speed value is being forced on the user, it may still be confusing to someone.
        'so alert the user that they are changing the op speed..


        If atd.com.m_AssetTypeID = 1 Then
            With atd.demod
                'call to   demod.CalculateOperating speed 
                Dim newOpSpeed As Single = System.Math.Round(.Spec.SyncSpeed - 75 * (.Spec.SyncSpeed - .Speed) / (.PctFLA - 25))
                atd.demod.NPOperatingSpeed = newOpSpeed
                ' Sets the pending-save flag on the nameplate operating speed rather than writing
                ' it to the database here.
                atd.demod.NPOperatingSpeed_pendingSave = True

                UpdateSpeedOnAssetSummary(13, newOpSpeed)

                'structure uses local dataset, so update it to reflect the new opSpeed
                InitializeNamePlateData()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Writes the speed into data_value of the first q_belmemex_as_sum row that has the fixed
    ''' eu_db_site and eu_db_id and the given type id, passed as a quoted string. At least one row
    ''' must match, or dataRows(0) throws. AcceptChanges then commits every pending edit in the
    ''' whole asset summary dataset.
    ''' </summary>
    Private Sub UpdateSpeedOnAssetSummary(as_nc_type_id As Integer, speed As Single)
        Dim selectStatement As String = String.Format("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '{0}'", as_nc_type_id)
        Dim dataRows() As DataRow = atd.com.m_AssetSummary.Tables("q_belmemex_as_sum").Select(selectStatement)
        Dim oldSpeed As Single = dataRows(0).Item("data_value")
        dataRows(0).Item("data_value") = speed
        atd.com.m_AssetSummary.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Mirrors the manual speed path for asset type 1. It restores the original nameplate speed,
    ''' reruns the spectrum and band alarm recalculation, updates the summary row and reloads the
    ''' nameplate data.
    ''' </summary>
    Private Sub ResetNameplateOperatingSpeedToOriginalNameplateSpeed()
        If atd.com.m_AssetTypeID = 1 Then
            atd.demod.NPOperatingSpeed_pendingSave = True
            atd.demod.NPOperatingSpeed = atd.com.m_OriginalNameplateSpeed

            ' this updates demodulation calcs based on new  speed 
            _demodCalculations.CalcSpectrum(False, False, Nothing, False)
            'then update the band alarms & frequency onlypeak speed values
            RecalculateToOperatingSpeedBandPeaks()
            UpdateSpeedOnAssetSummary(13, atd.demod.NPOperatingSpeed)

            InitializeNamePlateData()
        End If
    End Sub

    ''' <summary>
    ''' The message is shown for every asset type, even though the reset itself only acts on type 1.
    ''' </summary>
    Private Sub RecalculateOriginalBandPeaks()
        ResetNameplateOperatingSpeedToOriginalNameplateSpeed()
        InformUser.Info(MultiLang.Translate("Alarms were reset to original nameplate speed."), MultiLang.Translate("Speed Change"))
    End Sub

    ''' <summary>
    ''' The speed is recomputed and saved only when RecalcAndEditDefaultBandAlarms(True) returns
    ''' True. SetAlarmGrid runs in both cases, and any exception is logged.
    ''' </summary>
    Private Sub RecalculateToOperatingSpeedBandPeaks()
        Try

            If _bandAlarms.RecalcAndEditDefaultBandAlarms(True) Then

                ' When PctFLA is above 150 the speed is set to 0 and Speed_lc_status is left
                ' unchanged. As a result, UpdateSpeedOnGui shows "0" only if the status is already
                ' 0.
                If atd.demod.Spec.bPercentFLAAbove150 Then
                    ' 20180422 if the fla is 150% then the scale of the chart is different and setting the speed works incorrectly.
                    ' when the percent fla is 150% then we would need to find the peak that is closet to syncrhonous speed and set our speed to that.
                    ' currently, you can set the speed using the asset summary screen.
                    atd.demod.Speed = 0.0
                Else
                    ' Otherwise the speed is the value UserVerifySpeed returns for this form.
                    atd.demod.Speed = _demodCalculations.UserVerifySpeed(Me)
                End If

                UpdateSpeedOnGui()
                Dim myDB As New SaveDemodData(atd)

                ' Saves through Update_Demod_NamePlateChange; the manual speed path uses
                ' Update_Demod_SpeedChanged instead.
                myDB.Update_Demod_NamePlateChange()
                FormControlSharedMethods.setDataSaved(Me.atd, False)

            End If
            SetAlarmGrid()
        Catch ex As Exception
            Debug.DisplayError(ex, "in FormDemodSpectrum :: RecalcDefaultBandPeaksMenu_Click")
        End Try
    End Sub

    Private Sub RecalcDefaultBandPeaksMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RecalculateToOperatingSpeedBandPeaks()
    End Sub

    Private Sub RecalcOriginalPeaksMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RecalculateOriginalBandPeaks()
    End Sub

    ''' <summary>
    ''' The two cursor keys come from MoveCursorLeftKey and MoveCursortRightKey. e.Handled is set so
    ''' that no other control acts on those keys; every other key passes through.
    ''' </summary>
    Private Sub FormDemodSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim leftKeycode As Keys = MoveCursorLeftKey
        Dim rightKeycode As Keys = MoveCursortRightKey
        If e.KeyCode = rightKeycode Or e.KeyCode = leftKeycode Then
            e.Handled = True
            If e.KeyCode = rightKeycode Then
                MoveCursor("right")
            ElseIf e.KeyCode = leftKeycode Then
                MoveCursor("left")
            End If
        End If
    End Sub

    Private Sub cmdPrevAlarm_Click(sender As Object, e As EventArgs) Handles cmdPrevAlarm.Click
        SelectAlarms("prev")
    End Sub

    Private Sub cmdNextAlarm_Click(sender As Object, e As EventArgs) Handles cmdNextAlarm.Click
        SelectAlarms("next")
    End Sub

    ''' <summary>
    ''' The Hz and RPM buttons both call SpeedModeChanged, passing the matching mode constant from
    ''' the spectrum settings.
    ''' </summary>
    Private Sub rdoSwitchToHz_Click(sender As Object, e As EventArgs) Handles rdoSwitchToHz.Click
        SpeedModeChanged(atd.demod.Spec.SpeedMode_Hz)
    End Sub

    Private Sub rdoSwitchToRPM_Click(sender As Object, e As EventArgs) Handles rdoSwitchToRPM.Click
        SpeedModeChanged(atd.demod.Spec.SpeedMode_RMS)
    End Sub

    ''' <summary>
    ''' Gives the alarm grid focus as soon as the pointer enters it.
    ''' </summary>
    Private Sub GridAlarms_MouseEnter(sender As Object, e As EventArgs) Handles GridAlarms.MouseEnter
        GridAlarms.Select()
    End Sub

    Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        BringToFront()
    End Sub

    ''' <summary>
    ''' This file passes 0, 1 and 2 to LoadFrmBandAlarms from the add, delete and edit buttons.
    ''' </summary>
    Private Sub cmdAddband_Click(sender As Object, e As EventArgs) Handles cmdAddband.Click
        LoadFrmBandAlarms(0)
    End Sub

    Private Sub cmdDeleteband_Click(sender As Object, e As EventArgs) Handles cmdDeleteBand.Click
        LoadFrmBandAlarms(1)
    End Sub

    Private Sub cmdEditband_Click(sender As Object, e As EventArgs) Handles cmdEditBand.Click
        LoadFrmBandAlarms(2)
    End Sub

    Private Sub ScrollHChart_ValueChanged(sender As Object, e As EventArgs) Handles ScrollHChart.ValueChanged
        ' Scroll events are ignored until isFormInitialize is True, so values set during setup do
        ' not move the chart.
        If isFormInitialize Then _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart)
    End Sub

    ''' <summary>
    ''' Does nothing if the plot is already linear or if this event is the box being unchecked.
    ''' Points 1 onward are converted with ConvertToLinearVC (20, current mode) and point 0 is
    ''' forced to 0. The cursor readouts are cleared because they hold values in the old units.
    ''' </summary>
    Private Sub optLinear_Checked(sender As Object, e As EventArgs) Handles optLinear.CheckedChanged
        Dim j, length As Long
        If atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot Or Not optLinear.Checked Then Exit Sub

        length = _chartLineChart_Spectrum.Length - 1
        _chartLineChart_Spectrum.Y(0) = 0


        For j = 1 To length
            _chartLineChart_Spectrum.Y(j) = VoltageCurrentConversion.ConvertToLinearVC(CDbl(_chartLineChart_Spectrum.Y(j)), 20, atd.com.m_Mode)
        Next j

        GridCursor.ActiveSheet.Cells(_grHCursorAmp, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorHZ, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorRPM, 1).Text = ""
        atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot
        chart.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.South
        _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)

        UpdateCursorGrid()
        UpdateGridAlarms()
        SetAlarmGrid()
        ' Resets the zoom to "Full". This fires CboScale_SelectedIndexChanged only if the index
        ' was not already 0.
        CboScale.SelectedIndex = 0
        UpdateCursorGrid()

        CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
        cboYmove.SelectedIndex = 0
        _ampSelected = AmplitudeType.Line
    End Sub

    ''' <summary>
    ''' Mirror of the linear handler using ConvertToDecibelVC, with the X axis placed North. Unlike
    ''' the linear handler, it leaves the zoom selection as it is.
    ''' </summary>
    Private Sub optDB_Checked(sender As Object, e As EventArgs) Handles optDB.CheckedChanged
        Dim j As Long, length As Long

        If atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot Or Not optDB.Checked Then Exit Sub

        length = _chartLineChart_Spectrum.Length - 1
        _chartLineChart_Spectrum.Y(0) = 0

        For j = 1 To length
            _chartLineChart_Spectrum.Y(j) = VoltageCurrentConversion.ConvertToDecibelVC(CDbl(_chartLineChart_Spectrum.Y(j)), 20)
        Next j

        GridCursor.ActiveSheet.Cells(_grHCursorAmp, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorHZ, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorRPM, 1).Text = ""
        atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot
        chart.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.North
        _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)

        UpdateCursorGrid()
        UpdateGridAlarms()
        SetAlarmGrid()

        CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
        cboYmove.SelectedIndex = 0
        _ampSelected = AmplitudeType.DB
    End Sub

    Private Sub GridAlarms_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridAlarms.CellClick
        Try
            ' The alarm column is reselected when a different column is clicked, or when the same
            ' column is right-clicked and it is not column 0. Example: right-clicking column 0
            ' while it is already selected does nothing.
            If (e.Button = MouseButtons.Right And e.Column > 0) Or _gridAlarmsSelectedCol <> e.Column Then
                _gridAlarmsSelectedCol = CShort(e.Column)
                changeBandAlarmBGColor(_gridAlarmsSelectedCol)
                HighLightAlarm()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        ' -1 means no alarm column is selected; both the grid colouring and _gridAlarmsSelectedCol
        ' are set to it.
        changeBandAlarmBGColor(-1)
        _gridAlarmsSelectedCol = -1
    End Sub

    ''' <summary>
    ''' Builds a composeDiagnosticMsg with message type 1 and the asset's identifiers. It passes the
    ''' message to the "Messaging" component through a late-bound methodInterface call, and any
    ''' failure is logged.
    ''' </summary>
    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)

        Dim uiMessagingRef As Object
        Dim cdm As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            uiMessagingRef = UI.getComponentRef("Messaging")
            cdm.AssetOrgSite = atd.com.m_AssetOrgSite
            cdm.MsgTypeId = 1
            cdm.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            cdm.TestTypeID = atd.com.m_TestTypeId
            cdm.AssetName = atd.com.m_AssetName
            cdm.AssetUUID = atd.com.m_AssetUUID

            uiMessagingRef.methodInterface("composeDiagnosticMsg", cdm)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)

        ' Tests with tech_type_id 9 get a "Not Available" box instead of the corrections dialog.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The test data, parent form, UI reference and assembly location are all set before
        ' FormInitialize. The dialog is then shown modally with this form as its owner.
        Dim correctionsForm = New FormCorrectionsDialog(_refs, Me)
        With correctionsForm
            .SetActiveTestData = atd
            .SetParentForm = Me
            .setUiRef(UI)
            .SetAssemblyLocation = assemblyLocation
            .FormInitialize()
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog(Me)

        End With
    End Sub

    Private Sub cboRange_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            ' The range id is read late-bound from the Tag of the selected item. Id 0 shows the
            ' alarm zones and enables GroupBox3; any other id clears the alarm zones and labels
            ' and disables it.
            atd.demod.RangeRefID = sender.selecteditem.tag
            changeRangeData()
            UpdateChartForRangeSwap(chart)
            If atd.demod.RangeRefID = 0 Then
                SetAlarmGrid()
                GroupBox3.Enabled = True
            Else
                chart.ChartArea.PlotArea.AlarmZones.Clear()
                chart.ChartLabels.LabelsCollection.Clear()
                GroupBox3.Enabled = False
            End If
            _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)
            Dim val As Integer
            CboScale.Items.Clear()
            CboScale.Items.Add(MultiLang.Translate("Full"))
            ' The quotient is rounded to Integer on assignment. Example: Range 1000 and
            ' CarrierFreq 500 give val 5, so the list becomes "Full", x 2, x 4, x 8, x 16, x 32.
            val = 3 + atd.demod.Range / atd.demod.CarrierFreq
            For i = 1 To val
                CboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
            Next i

            atd.demod.Spec.ScaleIndex = 0
            ' Setting index 0 triggers the zoom handler only if a different scale was selected
            ' before.
            CboScale.SelectedIndex = atd.demod.Spec.ScaleIndex
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Acts only once the form is initialized. It copies row 0 of the x point data into a new
    ''' one-row array, zooms around the cursor at the selected scale, and then stores the index.
    ''' Errors appear in a message box instead of being logged.
    ''' </summary>
    Private Sub CboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboScale.SelectedIndexChanged
        'added, should be consistent with other formSpectrum versions
        Dim Xtemp As Double(,)
        Dim I As Integer

        Try
            If isFormInitialize Then
                ReDim Xtemp(0, atd.demod.m_xPointData.Length - 1)
                For I = 0 To atd.demod.m_xPointData.Length - 1
                    Xtemp(0, I) = atd.demod.m_xPointData(0, I)
                Next
                _chartZoom.ZoomInOnCursor(chart, CboScale.SelectedIndex, atd.demod.Spec.chGroup_Prm, Xtemp, _chartLineChart_VLine, atd.com.m_Mode, ScrollHChart)
                atd.demod.Spec.ScaleIndex = sender.SelectedIndex

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' After a cursor is toggled, the cursor grid and alarm readouts are refreshed so that they
    ''' match the visible cursors.
    ''' </summary>
    Private Sub chkVertical_CheckedChanged(sender As Object, e As EventArgs) Handles chkVertical.CheckedChanged
        SetVerticalCursor()
        UpdateCursorGrid()
        UpdateGridAlarms()
    End Sub

    Private Sub chkHorizontal_CheckedChanged(sender As Object, e As EventArgs) Handles chkHorizontal.CheckedChanged
        SetHorizontalCursor()
        UpdateCursorGrid()
        UpdateGridAlarms()
    End Sub

    Private Sub cmdUp_Click(sender As Object, e As EventArgs) Handles cmdUp.Click
        MoveCursor("up")
    End Sub

    Private Sub cmdDown_Click(sender As Object, e As EventArgs) Handles cmdDown.Click
        MoveCursor("down")
    End Sub

    Private Sub cmdLeft_Click(sender As Object, e As EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(sender As Object, e As EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    Private Sub closeMenu_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

    Private Sub closeAllMenu_Click(sender As Object, e As EventArgs)
        ' The CloseAll flag on the shared test data is set before Close, so it is already True
        ' while this form closes.
        atd.com.CloseAll = True
        Close()
    End Sub

End Class
