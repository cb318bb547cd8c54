Imports System.IO.Path
Imports System.Convert
Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports belmemex.emax.calculations
Imports Newtonsoft.Json
Imports ZenroLin.Simplified


Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable

#Region "Declare Variables"

#End Region
    Private Sub InitializeGridCursor()
        With GridCursor.ActiveSheet

            _grNum_Poles = 1
            _grFLA = 2
            _grLoadVar = 3
            _grMaxVar = 4
            _grSpeed = 6
            _grHCursorAmp = 8
            _grVCursorHZ = 9
            _grVCursorRPM = 10
            _grAmpAtVCursor = 11
            _grPolePass = 13
            _grMechanical = 14
            _grReflected = 15

            ' The "#.00" format shows fractions without a leading zero. For example, 0.5 shows as
            ' ".50" and 0 as ".00".
            .Cells(_grNum_Poles, 1).Text = Format(atd.com.m_NPPoles, "#.00")
            .Cells(_grFLA, 1).Text = Format(atd.demod.PctFLA, "#.00")
            .Cells(_grLoadVar, 1).Text = Format(atd.demod.LoadVar, "#.00")
            .Cells(_grMaxVar, 1).Text = Format(atd.demod.MaxLoadVar, "#.00")
            .Cells(_grSpeed, 1).Text = Format(atd.demod.Speed, "#.00")
        End With
    End Sub
    Public Sub AddContextMenus()
        ' Create context menu items
        ' Add string table items
        Me.ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
        Me.ctxtMenuShowAll.Checked = True
        ' Create the context menu for the form
        Me.showGraphMenu = New ContextMenu()
        Me.showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
        Me.showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
        ' Show the form's context menu instead of the control's.
        Me.ContextMenu = showGraphMenu
    End Sub
    Public Overrides Sub MenuShowAll()
        ' The Checked guard keeps repeated clicks from growing the form by the panel height again.
        ' MenuShowGraphOnly relies on the same guard when shrinking.
        If ctxtMenuShowAll.Checked Then
            'already showing all
            Exit Sub
        End If
        ' Show all
        'Shows the bottom panel and calculate the height of the bottom panel
        Me.PanelBottom.Visible = True
        'Sets context menu for the background of the chart
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True

        'resize the form width and height to normal
        Me.Width = Me.Width
        ' Growing the form by the panel height keeps the chart area the same size when the panel
        ' reappears.
        Me.Height = Me.Height + Me.PanelBottom.Height
    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then
            'already showing graph only
            Exit Sub
        End If
        ' Show graph only
        'Make invisible the bottom panel and calculate the height after the bottom panel is close

        Me.PanelBottom.Visible = False
        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False

        Me.Width = Me.Width
        Me.Height = Me.Height - Me.PanelBottom.Height

    End Sub

#Region "FormDemodAlarm Popup Menu Operations"
    ''' <summary>
    ''' Load or Add or Delete Limit criteria
    ''' </summary>
    ''' <param name="Type">
    ''' 0 = add new row of band alarm data, 1 = delete row of band alarm data, 2 = edit row of band alarm data
    ''' </param>
    ''' <remarks>Add or edit or delete require this form to load up again</remarks>
    Private Sub LoadFrmBandAlarms(ByVal Type As Byte)
        Dim ds As DataSet = Nothing

        If Type = 0 Then
            ' Add passes -1 so no existing band stays highlighted while the new one is being
            ' defined.
            changeBandAlarmBGColor(-1)
            InitNewBandAlarm(ds)
        Else
            ' A selection of -1 (no band, as set after a delete) is replaced by 1, the first band,
            ' so the edit or delete dialog still opens.
            If _gridAlarmsSelectedCol = -1 Then  '-1 means no col is selected
                _gridAlarmsSelectedCol = 1
            End If
            changeBandAlarmBGColor(_gridAlarmsSelectedCol)

            'CHANGE: load the dataset used
            ds = atd.demod.dsBandAlarms.Copy
        End If

        Dim bandAlarmsFrm As New formBandAlarms
        bandAlarmsFrm.SetUI = UI
        bandAlarmsFrm.SetActiveTestData = atd
        bandAlarmsFrm.SetParentForm = Me
        bandAlarmsFrm.FormInitialize(Type, atd.demod.Spec.PlotMode, atd.demod.Spec.Speed_CurrentMode, ds, _ampSelected)
        bandAlarmsFrm.StartPosition = FormStartPosition.CenterParent
        bandAlarmsFrm.ShowDialog(Me)
        bandAlarmsFrm = Nothing

        ' The dialog is modal, so this runs only after it closes. It re-highlights whatever
        ' _gridAlarmsSelectedCol holds by then, because the add, edit and delete methods of this
        ' form change it.
        changeBandAlarmBGColor(_gridAlarmsSelectedCol)
    End Sub

    ''' <summary>
    ''' Add new band alarm to dsBandAlarms
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <remarks></remarks>
    Private Sub InitNewBandAlarm(ByRef ds As DataSet)
        Try
            ds = atd.demod.dsBandAlarms.Copy
            Dim bandAlarmsRows() As DataRow =
                    ds.Tables("BandAlarms").Select("", "LCOrderSeq ASC")

            Dim CriteriaRow As DataRow = ds.Tables("BandAlarms").NewRow
            ' The new band is numbered one past the existing count, so it sorts last. With 3 bands
            ' it gets 4.
            CriteriaRow("LCOrderSeq") = bandAlarmsRows.Length + 1
            CriteriaRow("BandName") = ""

            ' take the point from the user where he right clicks on the tread chart and use it to add the new band
            ' there are many times that this point is the user's best guess of the fault frequency and will require modification
            If (_chartLineChart_HLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show) Then       ' Band shows
                ' The chart X axis is in the current display units, so dividing by
                ' _speedmultiplier gives Hz. For example, a cursor at 1770 RPM becomes 1770 / 60 =
                ' 29.5 Hz. The horizontal cursor amplitude is passed only while that line is
                ' shown; otherwise it is 0.
                BandAlarmCalculations.CalcNewBandAlarm(CriteriaRow, CSng(_chartLineChart_VLine.X(0) / _speedmultiplier), atd, CSng(_chartLineChart_HLine.Y(0)))
            Else
                BandAlarmCalculations.CalcNewBandAlarm(CriteriaRow, CSng(_chartLineChart_VLine.X(0) / _speedmultiplier), atd, 0)
            End If

            CriteriaRow("BandSelected") = True

            ds.Tables("BandAlarms").Rows.Add(CriteriaRow)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub SelectAlarms(ByVal Direction As String)
        Dim lastCol As Short
        Try
            ' Change to make function safe when grid is empty
            lastCol = GridAlarms.ActiveSheet.ColumnCount
            Select Case Direction
                Case "next"
                    ' Band columns run from 1 to ColumnCount - 1 and selection wraps at both ends.
                    ' After a delete, -1 steps to 0, and the check below raises anything under 1
                    ' to 1.
                    If lastCol - 1 = _gridAlarmsSelectedCol Then
                        _gridAlarmsSelectedCol = 1
                    Else
                        _gridAlarmsSelectedCol += 1
                    End If

                Case "prev"
                    If 1 = _gridAlarmsSelectedCol Then
                        _gridAlarmsSelectedCol = lastCol - 1
                    Else
                        _gridAlarmsSelectedCol -= 1
                    End If

            End Select

            ' Do not change index if grid is empty
            If 1 > _gridAlarmsSelectedCol Then _gridAlarmsSelectedCol = 1

            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            HighLightAlarm()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Function SpeedModeChanged(ByVal SpeedType As Byte) As Boolean

        Dim i As Int16
        Dim sheet As FarPoint.Win.Spread.SheetView
        Dim s() As String

        Try
            'switch speed mode. need to set x-axis scroll min/max after mode changed
            If Not atd.demod.Spec.Speed_CurrentMode = SpeedType Then
                _demodCalculations.ChangeSpeedMode(SpeedType, _chartLineChart_Spectrum, _chartLineChart_VLine)

                'set x-axis scroll min/max
                chart.ChartArea.AxisX.Min = 0
                chart.ChartArea.AxisX.Max = _chartLineChart_Spectrum.MaxX
                ' Stretch the horizontal cursor line to the new axis maximum, since the X range
                ' changes by a factor of 60 between modes.
                _chartLineChart_HLine.X(1) = _chartLineChart_Spectrum.MaxX

                If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Frequency (Hz)")
                    _speedmultiplier = 1
                Else
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Speed (RPM)")
                    _speedmultiplier = 60
                End If

                ' Order matters here: zoom first, then centre on the vertical cursor, then sync
                ' the scrollbar to the resulting view.
                _chartingObj.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), CboScale.SelectedIndex)

                _chartingObj.CenterAxisOnPoint(chart, _chartLineChart_VLine.X(0), atd.demod.Spec.chGroup_Prm, 0)

                _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart)

                _chartingObj.SetAxisAnnoFormat(chart.ChartArea.AxisY)
                'set the rows in the demodAlarm grid
                sheet = GridAlarms.ActiveSheet
                ' Column 0 is not a band. The displayed values in rows 1, 2 and 6 are rebuilt from
                ' the values stored in each column's Tag, not from the cell text, so switching
                ' back and forth never compounds the scaling. For example, a stored 29.5 shows as
                ' "29.5" in Hz and "1770" in RPM. Each Tag must hold at least three entries.
                For i = 1 To sheet.Columns.Count - 1
                    s = CType(sheet.Columns(i).Tag, String())

                    sheet.Cells(1, i).Text = Format(Val(s(0)) * _speedmultiplier, "0.###")
                    sheet.Cells(2, i).Text = Format(Val(s(1)) * _speedmultiplier, "0.###")
                    sheet.Cells(6, i).Text = Format(Val(s(2)) * _speedmultiplier, "0.###")
                Next
                SetAlarmGrid()
            End If

            ' Returns True even when the mode was unchanged. On an exception the function falls
            ' through and returns False.
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, " in SpeedModeChanged :: FormDemodSpectrum")
        End Try
    End Function

#Region "set band alarm of the form"
    ''' <summary>
    ''' Move the changes of all band alarms from DemodSpectrumForm to BandAlarmFrm
    ''' </summary>
    ''' <param name="NewAlarmDS"></param>
    ''' <returns>If there is a change</returns>
    ''' <remarks></remarks>
    Public Function AddNewBandAlarm(ByRef NewAlarmDS As DataSet) As Boolean
        Dim row() As DataRow
        Dim rowCheck() As DataRow

        Try
            ' Only the first row flagged BandSelected is used. If none is flagged, row(0) throws
            ' and the method returns False.
            row = NewAlarmDS.Tables("BandAlarms").Select("BandSelected=True")

            If _bandAlarms.AddNewBandAlarm(row(0)) Then
                FormControlSharedMethods.setDataSaved(atd, False)
            End If
            rowCheck = NewAlarmDS.Tables("BandAlarms").Select("LCOrderSeq='" & row(0).Item("LCOrderSeq") & "'")
            ' More than one row with the same LCOrderSeq means the new band collides with an
            ' existing position, so the display position is adjusted.
            If rowCheck.Length > 1 Then
                _demodCalculations.ChangeDisplayPosition(row(0))
            End If

            SetAlarmGrid()
            ' The grid column index of a band equals its LCOrderSeq.
            _gridAlarmsSelectedCol = CShort(row(0).Item("LCOrderSeq"))
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Change and save the band alarm of frmCriteria into the current database
    ''' </summary>
    ''' <param name="NewAlarmDS">Band alarm in frmCriteria</param>
    '''<remarks>NewAlarmDS is a ByRef, band alarm in frmCriteria will be empty
    '''to trigger SetAlarmGrid in FrmCriteria </remarks>
    Public Function EditBandAlarm(ByRef NewAlarmDS As DataSet) As Boolean
        Dim row() As DataRow

        Try
            row = NewAlarmDS.Tables("BandAlarms").Select("BandSelected=True")

            If _bandAlarms.Edit(row(0)) Then
                FormControlSharedMethods.setDataSaved(atd, False)
            End If

            SetAlarmGrid()
            _gridAlarmsSelectedCol = CShort(row(0).Item("LCOrderSeq"))
            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            ' NewAlarmDS is ByRef, so the caller's dataset is replaced with a fresh copy of the
            ' saved alarms.
            NewAlarmDS = Nothing
            NewAlarmDS = atd.demod.dsBandAlarms.Copy

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function
    Public Function DeleteSelectedBandAlarm(ByRef new_alarm_dataset As DataSet) As Boolean
        Dim row() As DataRow

        Try
            row = new_alarm_dataset.Tables("BandAlarms").Select("BandSelected=True")

            If _bandAlarms.deleteRowFromATDDemodTest(row(0)) Then
                FormControlSharedMethods.setDataSaved(atd, False)
                SetAlarmGrid()
            End If

            'CHANGE: prevent a change to a deleted band
            _gridAlarmsSelectedCol = -1

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Select a clicked alarm on the grid by changing the background color
    ''' </summary>
    ''' <param name="selection"></param>
    ''' <remarks></remarks>
    Public Sub selectBandAlarm(ByVal selection As Short)
        Try
            _gridAlarmsSelectedCol = selection 'select(s) the band alarm clicked on
            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            HighLightAlarm()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "show graph menu"

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles showGraphMenu.Popup
        ' Make sure that all other forms are not on top of Trend form and show the context menu
        Me.BringToFront()
    End Sub

    Private Sub CalcSpeedByPolePassMenu_click(sender As Object, e As System.EventArgs)
        ' is_pole_pass only selects the wording of the message; the speed itself comes from the
        ' matching peak.
        CalculateSpeedChangeRequested(atd.demod.Spec.PolePassSpeed, True)
    End Sub
    Private Sub CalcSpeedByMechanicalMenu_click(sender As Object, e As System.EventArgs)
        CalculateSpeedChangeRequested(atd.demod.Spec.MechanicalSpeed, False)
    End Sub
    Private Sub CalculateSpeedChangeRequested(ByVal speed_to_use As Single, ByVal is_pole_pass As Boolean)

        ' Snapshot the band alarms before the speed is changed. The recalculation below can drop
        ' rows, and any rows missing afterwards are restored from this copy.
        Dim paded_alarms As DataTable = atd.demod.dsBandAlarms.Tables("BandAlarms").Copy

        ' Chane the demod object's speed to the passed in speed and save it
        SaveTheNewSpeed(speed_to_use)

        '// SCR 39964 - if auto ID mech or polepass speed we need to update the NP Operating speed to 
        '//  reflect the new speed 
        UpdateOperatingSpeedFromManualSelection()

        '// SCR 40014 - setting a flag so values don't get reset when we recalc band alarms
        _speedJustUpdated = True
        ' Refresh the data in the namplate tables
        Me.InitializeNamePlateData()

        ' Format the message to present to the user
        Dim recalced_message As String = ""
        Select Case atd.com.m_AssetTypeID
            Case AssetType.Motor, AssetType.Generator, AssetType.ACDrive, AssetType.DCDrive
                'A message will appear on the screen that, for this test, speed ❮Nameplate Speed or Operating Speed❯ units has been updated to the speed of the identified ❮Pole Pass❯ peak

                If is_pole_pass Then
                    recalced_message = MultiLang.Translate("For this test, the speed has been updated to the speed of the selected Pole Pass peak.")
                Else
                    recalced_message = MultiLang.Translate("For this test, the speed has been updated to the speed of the selected Mechanical peak.")
                End If
            Case Else
                'A message will appear on the screen that ❮Nameplate Speed or Operating Speed❯ units has been adjusted to the identity of ❮Pole Pass❯ or ❮Mechanical❯ speed adjustments that were manually selected.

                If is_pole_pass Then
                    recalced_message = MultiLang.Translate("Operating Speed has been adjusted to identify the Pole Pass Speed that was manually selected.")
                Else
                    recalced_message = MultiLang.Translate("Operating Speed has been adjusted to identify the Mechanical Speed that was manually selected.")
                End If
        End Select

        ' Local-mode users are told the change stays in the local database.
        If _refs.UI.GetAppMode() = Global.belmemex.util.AppMode.FTLocal Then
            recalced_message &= Environment.NewLine &
                        MultiLang.Translate("This change will only apply to your LOCAL database and will not be upsynced to the network database. If you wish to make this change for future analysis you must make it while connected to the network database (e.g. Field Tester Network, Network Desktop, etc).")
        End If

        ' Inform the user of the action that may need taken and how to effect it
        InformUser.Info(recalced_message, MultiLang.Translate("Speed changed!"))

        ' Calc the spectrum again as required
        _demodCalculations.CalcSpectrum(False, False, Nothing, False)

        ' Must run after CalcSpectrum so the band peaks are computed from the spectrum at the new
        ' speed.
        Call Me.RecalculateToOperatingSpeedBandPeaks()

        Try
            ' Restore into the band alarms dataset the saved records that are missing from it
            Dim padded As DataRow() = paded_alarms.Select()
            ' Rows are matched on Ordering_Seq against actualTable. A missing row is imported into
            ' both actualTable and BandAlarms so the two tables stay aligned. Rows already present
            ' are left as recalculated.
            For i = 0 To padded.Length - 1
                Dim query As String = String.Format("Ordering_Seq = {0}", padded(i).Item("Ordering_Seq"))
                If atd.demod.dsBandAlarms.Tables("actualTable").Select(query).Length = 0 Then
                    atd.demod.dsBandAlarms.Tables("actualTable").ImportRow(padded(i))
                    atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(padded(i))
                End If
            Next

            _bandAlarms.CleanDeletedAlarms()

            Me.SetAlarmGrid()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to update the band alarms"), Nothing, "Error")
        End Try
        _speedJustUpdated = False
    End Sub
    Public Sub SaveTheNewSpeed(ByVal new_speed As Single)

        atd.demod.Speed = new_speed
        ' A zero or negative speed is stored with status 1 and is shown as lookup text instead of
        ' a number. The status must be set before UpdateSpeedOnGui, which reads it.
        If atd.demod.Speed > 0 Then
            atd.demod.Speed_lc_status = 0
        Else
            atd.demod.Speed_lc_status = 1
        End If

        Debug.WriteLine("SaveTheNewSpeed -------")
        Debug.WriteLine("    Speed: " & new_speed)
        Debug.WriteLine("    Speed_lc_status: " & atd.demod.Speed_lc_status)

        Me.UpdateSpeedOnGui()

        Dim save_demod As New SaveDemodData(atd)
        save_demod.Update_Demod_SpeedChanged()

        ' Save the speed on this test first, then update the other test data, and only then mark
        ' the data as unsaved.
        UpdateSpeedForAllAtd(atd.demod.Speed)

        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub
    Public Sub UpdateSpeedOnGui()
        Debug.WriteLine("UpdateSpeedOnGui :: lc_status: " & CStr(atd.demod.Speed_lc_status))

        If atd.demod.Speed_lc_status = 0 Then
            ' The "#.##" format renders zero as an empty string, so zero is written explicitly.
            If atd.demod.Speed = 0 Then
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = "0"
            Else
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = atd.demod.Speed.ToString("#.##")
            End If
        Else
            Dim sss As String = ""
            Try
                Dim LCriteria = _refs.GetComponentRef("Alert Alarm")
                Dim text As String = LCriteria.lookupException(4, sss)
                GridCursor.ActiveSheet.Cells(_grSpeed, 1).Text = text

            Catch ex As Exception
                Debug.DisplayError(ex, "In FormDemodSpectrum :: UpdateSpeedOnGui")
            End Try
        End If
    End Sub
    Private Sub SaveDemodNameplateOperatingSpeed(ByVal new_speed As Integer)
        _refs.GetComponentRef("pdl").editAssetOperatingSpeed(atd.com.m_AssetOrgSite,
                                                             atd.com.m_AssetUUID,
                                                             new_speed,
                                                             _refs.ActiveSelection.site.site_code)
    End Sub
    ''' <summary>
    ''' SCR 39964 : if nameplate is changed by the base alarming the operatiing speed should also be changed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateOperatingSpeedFromManualSelection()
        ' if we have auto peaked the speed we need to update a number of values in the system
        If atd.com.m_AssetTypeID = 1 Then
            ' this is a motor so update the speed
            With atd.demod
                ' Converts the chosen speed into a nameplate operating speed by scaling the slip
                ' from synchronous speed by 75 / (PctFLA - 25). For example, SyncSpeed 1800, Speed
                ' 1770 and PctFLA 100 give 1800 - 75*30/75 = 1770, while PctFLA 50 gives 1800 -
                ' 75*30/25 = 1710. PctFLA must not be 25, because the divisor would then be zero.
                Dim new_op_speed_singl = CSng(Math.Round(.Spec.SyncSpeed - (75 * (.Spec.SyncSpeed - .Speed) / (.PctFLA - 25))))
                Dim new_op_speed As Integer = CInt(new_op_speed_singl)
                ' set the new operating speed value
                atd.demod.NPOperatingSpeed = new_op_speed
                atd.demod.NPOperatingSpeed_pendingSave = True
                ' update the in-memory data table
                UpdateSpeedOnAssetSummary(13, new_op_speed_singl)
                ' reset the header information (overview speed)
                InitializeNamePlateData()
            End With
        End If
    End Sub
    Private Sub UpdateSpeedOnAssetSummary(ByVal as_nc_type_id As Integer, ByVal new_speed As Single)
        Dim filter As String = String.Format("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '{0}'", as_nc_type_id)
        Dim row As DataRow() = atd.com.m_AssetSummary.Tables("q_belmemex_as_sum").Select(filter)
        ' row(0) throws if the filter matches no summary row.
        Dim old_speed As Single = CSng(row(0).Item("data_value"))
        row(0).Item("data_value") = new_speed
        ' The edit is accepted at once, so it is not reported as a pending change of this table.
        atd.com.m_AssetSummary.AcceptChanges()
    End Sub
    Private Sub ResetNameplateOperatingSpeedToOriginalNameplateSpeed()
        ' if we have auto peaked the speed we need to update a number of values in the system
        If atd.com.m_AssetTypeID = 1 Then
            ' this is a motor so update the speed
            atd.demod.NPOperatingSpeed_pendingSave = True
            ' The original nameplate speed must be set before CalcSpectrum and the band
            ' recalculation so both use it.
            atd.demod.NPOperatingSpeed = atd.com.m_OriginalNameplateSpeed
            _demodCalculations.CalcSpectrum(False, False, Nothing, False)
            Call Me.RecalculateToOperatingSpeedBandPeaks()
            ' update the in-memory data table
            UpdateSpeedOnAssetSummary(13, atd.demod.NPOperatingSpeed)
            ' reset the header information (overview speed)
            InitializeNamePlateData()
        End If
    End Sub
    Private Sub RecalculateOriginalBandPeaks()
        ResetNameplateOperatingSpeedToOriginalNameplateSpeed()
        InformUser.Info(MultiLang.Translate("Alarms were reset to original nameplate speed."), MultiLang.Translate("Speed Change"))
    End Sub
    Private Sub RecalculateToOperatingSpeedBandPeaks()
        Try
            ' SCR #39227 : Re-caluclate using the passed in speed then tell the user
            '   what they need to do to see the re-calculated limits
            If _bandAlarms.RecalcAndEditDefaultBandAlarms(True) Then
                ' Above 150 % FLA the speed is set to 0 instead of asking the user to verify it.
                If atd.demod.Spec.bPercentFLAAbove150 Then
                    atd.demod.Speed = 0
                Else
                    atd.demod.Speed = _demodCalculations.UserVerifySpeed(Me)
                End If

                UpdateSpeedOnGui()
                Dim m_demodSave As New SaveDemodData(atd)

                m_demodSave.Update_Demod_NamePlateChange()
                FormControlSharedMethods.setDataSaved(atd, False)
            End If
            Call Me.SetAlarmGrid()
        Catch ex As Exception
            Debug.DisplayError(ex, "in FormDemodSpectrum :: RecalcDefaultBandPeaksMenu_Click")
        End Try
    End Sub
    Private Sub RecalcDefaultBandPeaksMenu_click(sender As Object, e As System.EventArgs)
        Call Me.RecalculateToOperatingSpeedBandPeaks()
    End Sub
    Private Sub RecalcOriginalPeaksMenu_click(sender As Object, e As System.EventArgs)
        Call Me.RecalculateOriginalBandPeaks()
    End Sub

#End Region

#Region "Form Events"
    Private Sub FormDemodSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'used to handle keys while the chart has the focus. it doesn't work looking for keys from the form (unless in a picture box control)
        Dim lcLeft As System.Windows.Forms.Keys = MoveCursorLeftKey()
        Dim lcRight As System.Windows.Forms.Keys = MoveCursortRightKey()

        ' The keys come from MoveCursorLeftKey and MoveCursortRightKey rather than fixed arrows.
        ' Marking the event handled stops the chart from also reacting to them.
        If e.KeyCode = lcRight Or e.KeyCode = lcLeft Then
            'don't let event bubble up to chart
            e.Handled = True
            'move the cursor
            If e.KeyCode = lcRight Then MoveCursor("right") Else If e.KeyCode = lcLeft Then MoveCursor("left")
        End If
    End Sub
    Private Sub cmdPrevAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevAlarm.Click
        SelectAlarms("prev")
    End Sub
    Private Sub cmdNextAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextAlarm.Click

        SelectAlarms("next")
    End Sub
    Private Sub rdoSwitchToHz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSwitchToHz.Click
        SpeedModeChanged(atd.demod.Spec.SpeedMode_Hz)
    End Sub
    Private Sub rdoSwitchToRPM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSwitchToRPM.Click
        SpeedModeChanged(atd.demod.Spec.SpeedMode_RMS)
    End Sub
    Private Sub GridAlarms_MouseEnter(sender As Object, e As EventArgs) Handles GridAlarms.MouseEnter
        ' Gives the grid focus on hover so it receives keyboard and wheel input without a click.
        GridAlarms.Select()
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub cmdAddband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddband.Click
        LoadFrmBandAlarms(0)
    End Sub
    Private Sub cmdDeleteband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteBand.Click
        LoadFrmBandAlarms(1)
    End Sub
    Private Sub cmdEditband_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditBand.Click
        LoadFrmBandAlarms(2)
    End Sub
    Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        ' Scroll events raised while the form is still being set up are ignored.
        If isFormInitialize = True Then
            _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart)
        End If
    End Sub
#End Region

End Class
