' Builds this form's menu bar, sends the chart and grids to the report for printing, and switches
' the displayed demod spectrum between the stored frequency ranges of the test. initMenu chooses
' its Options entries from the asset class, the asset type and atd.demod.CurrentRMS_1, and reads
' the save menu state set just before. For a range swap, CreateRangeComboBox fills cboRange from
' the DemodSpectrumData table, changeRangeData copies the row matching RangeRefID into atd.demod,
' and UpdateChartForRangeSwap reloads the spectrum series, resizes the axes and refreshes the
' grids. All of these share state through atd and the chart series fields, so atd must be assigned
' before any of them run.
#Region "Imports"

Imports System.Linq
Imports System.ComponentModel

Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO

Imports System.Environment

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports ZenroLin.Simplified
Imports belmemex.util

#End Region

Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil

    Implements ISaveTestData
    Implements IFormStackable

#Region " Variables "

#End Region

#Region "Set Function"
    ''' <summary>
    ''' Stores the path that CorrectDisplayUpdated later passes to DisplayUpdater.UpdateDemod, so it
    ''' must be set before that method is called.
    ''' </summary>
    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo As Object)

    End Sub
    ''' <summary>
    ''' The object stored here is the one print calls showDemodSpectrumReport on, so it has to be
    ''' assigned before printing or previewing.
    ''' </summary>
    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            _reportObj = value
        End Set
    End Property
#End Region

#Region " Property "

    ''' <summary>
    ''' The empty override does not call MyBase.OnGotFocus, so the base class handling for focus,
    ''' including raising GotFocus, does not run for this form.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)

    End Sub

#End Region

#Region " Menu's "

    ''' <summary>
    ''' Everything is built inside one Try with an empty Catch, so an exception stops the remaining
    ''' menus from being added and is not reported.
    ''' </summary>
    Private Sub initMenu()

        Try
            '-------------
            ' top options
            '-------------

            ' build file menu
            Dim fileMenu As ToolStripMenuItem = _
                            _menuBar.Items.Add("&" & MultiLang.Translate("File"))
            ' build file menu submenus
            Dim saveDataMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.S Or Keys.Control)
            ' These two items are kept in fields rather than locals because their Enabled state is
            ' read further down to enable or disable the recalculate items.
            SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.S Or Keys.Control)
            SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.S Or Keys.Control)
            Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
            Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
            Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
            Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.X Or Keys.Control)
            Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.X Or Keys.Control Or Keys.Shift)

            With fileMenu.DropDownItems
                .Add(SaveTestDataMenu)
                .Add(SaveChangedDataMenu)
                .Add(saveDataMenu)
                .Add(saveBitmapMenu)
                .Add(New ToolStripSeparator)
                .Add(printPreviewMenu)
                .Add(printMenu)
                .Add(New ToolStripSeparator)
                .Add(closeMenu)
                .Add(closeAllMenu)
            End With

            ' Runs after the save items are created and before the recalculate items read
            ' SaveTestDataMenu.Enabled, so moving it below the Options block would leave those
            ' items with the wrong state.
            FormControlSharedMethods.isSaveDataEnabled(Me, atd)

            ' build edit menu
            Dim editMenu As ToolStripMenuItem = _
                        _menuBar.Items.Add(MultiLang.Translate("Edit"))
            ' build edit submenus
            Dim notesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)

            With editMenu.DropDownItems
                .Add(notesMenu)
            End With

            ' build view menu
            Me.ViewMenu = _menuBar.Items.Add(MultiLang.Translate("View"))
            ' The View menu is filled using the form ID that the spec returns for the current test
            ' type; if nothing is added, the check at the end hides the View and Windows menus.
            FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.demod.Spec.FormID(atd.com.m_TestTypeId))

            ' build options menu
            Dim optionsMenu As ToolStripMenuItem = _
                            _menuBar.Items.Add(MultiLang.Translate("Options"))
            ' build options submenus
            Dim calcSpeedByMenu As ToolStripMenuItem = _
                        optionsMenu.DropDownItems.Add(MultiLang.Translate("Update Speed By"))

            Dim calcSpeedByCPMMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Pole Pass"), Nothing, AddressOf CalcSpeedByPolePassMenu_click)
            Dim calcSpeedByMechanicalMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Mechanical"), Nothing, AddressOf CalcSpeedByMechanicalMenu_click)

            ' The asset class ID gates several options below; class 3 gets neither the Pole Pass
            ' speed option nor any recalculate item.
            Dim assetClassID = AssetClassCheck.GetAssetClassId(_refs.Pdo, atd.com.m_as_type_code)

            With calcSpeedByMenu.DropDownItems
                ' For asset class 3 only the Mechanical choice is offered under Update Speed By.
                If Not assetClassID = 3 Then
                    .Add(calcSpeedByCPMMenu)
                End If
                .Add(calcSpeedByMechanicalMenu)
            End With

            ' Correct Displayed Data and the recalculate items appear only when CurrentRMS_1 is
            ' set on the demod data.
            If atd.demod.CurrentRMS_1 Then
                Dim correctDisplayedDataMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)

                With optionsMenu.DropDownItems
                    .Add(correctDisplayedDataMenu)
                End With

                If Not assetClassID = 3 Then
                    Select Case atd.com.m_AssetTypeID

                        Case "1", "2", "3", "5", "6", "7"
                            _recalcMenu = New ToolStripMenuItem(MultiLang.Translate("Recalculate by Existing Operating Speed"), Nothing, AddressOf RecalcDefaultBandPeaksMenu_click)

                            With optionsMenu.DropDownItems
                                .Add(_recalcMenu)

                                ' The recalculate item is enabled exactly when Save Test Data is
                                ' disabled, so the two are never usable at the same time when the
                                ' menu is built.
                                _recalcMenu.Enabled = Not SaveTestDataMenu.Enabled
                            End With


                            ' Recalculating to the original nameplate speed is offered only for
                            ' asset type 1, on top of the existing-speed item.
                            If atd.com.m_AssetTypeID = 1 Then
                                _recalcOriginalMenu = New ToolStripMenuItem(MultiLang.Translate("Recalculate to Original Nameplate Speed"), Nothing, AddressOf RecalcOriginalPeaksMenu_click)

                                With optionsMenu.DropDownItems
                                    .Add(_recalcOriginalMenu)

                                    _recalcOriginalMenu.Enabled = Not SaveTestDataMenu.Enabled
                                End With
                            End If
                    End Select
                End If
            End If


            optionsMenu.DropDownItems.Add(New ToolStripSeparator)
            ' The Base Line item is added empty here and its submenu is filled by
            ' CreateSetBaseLineMenu.
            Me.BaselineMenu = CType(optionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
            CreateSetBaseLineMenu(Me, atd)


            ' build windows menu
            _menuBar.Items.Add(windowsMenu)

            ' Registers this form in the window lists under the same spec form ID used for the
            ' View menu.
            AddWindowItemToAll(Me, atd, atd.demod.Spec.FormID(atd.com.m_TestTypeId))

            ' hide the view and windows menus when the view menu has no items
            If Me.ViewMenu.DropDownItems.Count = 0 Then
                Me.ViewMenu.Visible = False
                windowsMenu.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' UpdateGraphInfo runs first because it rebuilds the chart area; the prepared chart and grids
    ''' must be taken from that rebuilt state.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)

        ' update the chart.  when updating the chart it removes certain
        ' user added items because it creates a new chart area.  this is
        ' OK, as we are printing from this point forward
        UpdateGraphInfo()

        ' change chart so that it fits on the printout or preview
        Dim prepChart As C1Chart = PrintingPreparation.PrepareChart(chart)

        ' change grid so that it fits on the printout or preview
        Dim prepNPGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim prepAlarmGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(GridAlarms, True, False)
        Dim prepCursorGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(GridCursor, False, False)

        ' Cursor grid rows are hidden according to which cursor lines are shown: rows 9 to 14 with
        ' the vertical line, row 8 with the horizontal line, and row 7 as well when both are
        ' shown.
        If _chartLineChart_VLine.Display Then
            prepCursorGrid.ActiveSheet.Rows(9, 14).Visible = False
        End If

        If _chartLineChart_HLine.Display Then
            prepCursorGrid.ActiveSheet.Rows(8).Visible = False

            If _chartLineChart_VLine.Display Then
                prepCursorGrid.ActiveSheet.Rows(7).Visible = False
            End If
        End If

        'print report
        _reportObj.showDemodSpectrumReport(prepChart, prepNPGrid, prepAlarmGrid, prepCursorGrid, atd.demod.Spec.dsChart, IsPreview)
    End Sub

    ''' <summary>
    ''' Recomputes the demod display and then flags the test data as unsaved, so the corrected
    ''' values count as a pending change.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()

        DisplayUpdater.UpdateDemod(atd, assemblyLocation)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Exposes atd, the test state that every method here reads and writes.
    ''' </summary>
    Public Property ActiveTestData As ActiveTestData

        Get
            Return atd
        End Get

        Set(ByVal value As ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

#Region " Control Generation "

#Region " Menu's "

    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked item's text, read late bound from sender, identifies which form to bring to
        ' the front.
        ClsFormControlUtil.SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

#End Region


    'formClosing -> formClosed -> formDispose
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Child forms are released only when the CloseAll flag is set on the shared test data.
        If (atd.com.CloseAll) Then FormControlSharedMethods.ReleaseChildren(atd)
    End Sub

#End Region
    Public Sub showForm()
        Me.Show()
    End Sub

#Region "Demod Range Swap Functions"

    ''' <summary>
    ''' Order matters: values are verified and default band alarm centers recomputed before any peak
    ''' recalculation, and the grids and chart labels are refreshed last so they show the final
    ''' speed.
    ''' </summary>
    Public Sub DisplayChanged()

        Try

            Dim demodcalculations As New calculations.Demod(ReferenceObjects.CreateReferenceObject(UI), atd)

            'verify good values to display.
            BandAlarmCalculations.verifyGoodCalculatePctFLA(atd)
            ' Band centers are recomputed on every call, before the optional recalculation below
            ' can edit the alarms.
            _bandAlarms.RecalcDefaultBandAlarmCenters()

            'user option to recalc peaks at a speed different from the saved speed
            If atd.com.defOption1Selected Or atd.demod.Spec.bPercentFLAAbove150 Then

                If _bandAlarms.RecalcAndEditDefaultBandAlarms() Then

                    If atd.demod.Spec.bPercentFLAAbove150 Then
                        atd.demod.Speed = 0.0F
                    Else
                        atd.demod.Speed = demodcalculations.UserVerifySpeed(Me)
                    End If

                    Me.UpdateSpeedOnGui()
                End If

                ' The recalc flag is cleared here so later calls do not repeat the peak
                ' recalculation.
                atd.demod.Spec.bReCalcPeaks = False

                Dim updateDemod As New SaveDemodData(atd)
                updateDemod.Update_Demod_NamePlateChange()
            End If

            'Display Grids Information
            SetAlarmGrid()
            Me.UpdatePercentFLA()

            'update chart information
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.demod.ProbeSetting))
            ' The probe label is set first because its text is passed into the chart info edit.
            _chartingObj.EditChartInfo(atd.demod.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text)


        Catch ex As Exception
            Debug.DisplayError(ex, "in FormDemodSpectrum :: DisplayChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Each list entry is a ComboBox object used only as a holder: Tag keeps the row's ref_id and
    ''' Text its name, which DisplayMember shows. The function returns True on success and the
    ''' default False after an exception.
    ''' </summary>
    Private Function CreateRangeComboBox() As Boolean
        Dim i As DataRow
        Dim cbObj As ComboBox
        Dim activeIndex As Short
        Dim tmpRow() As DataRow

        Try

            cboRange.Items.Clear()
            cboRange.Text = ""

            cboRange.DisplayMember = "Text"

            ' Only rows whose enabled column is '1' are listed, in ascending ref_id order.
            tmpRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("enabled='1'", "ref_id ASC")

            'If nothing is enabled, this is an older test
            If tmpRow.Length = 0 Then
                ' Falls back to the single row of the current RangeRefID, so the list then holds
                ' just that range.
                tmpRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("ref_id='" & atd.demod.RangeRefID & "'")
            End If

            For Each i In tmpRow
                cbObj = New ComboBox
                cbObj.Tag = i("ref_id")
                cbObj.Text = CStr(i("name"))
                cboRange.Items.Add(cbObj)

                'keep track of active range so we can set
                'active combo-item
                If i("ref_id") = atd.demod.RangeRefID Then _
                    activeIndex = CShort(cboRange.Items.Count - 1)
            Next

            'select the active range
            cboRange.SelectedIndex = activeIndex

            ' add handler to control
            AddHandler cboRange.SelectedIndexChanged, AddressOf cboRange_SelectedIndexChanged
            ' The handler is attached only after the initial selection, so filling the list does
            ' not trigger a range swap.
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

    Private Function GetCorrectRange(ByVal cbox_selecteditem_tag As Short) As Integer
        ' The range is the carrier frequency times ref_id plus one, also kept in _selected_range;
        ' for example, carrier 100 and ref_id 2 give 300.
        _selected_range = atd.demod.CarrierFreq * (cbox_selecteditem_tag + 1)
        Return _selected_range
    End Function

    ''' <summary>
    ''' The handler is detached around the assignment so a programmatic selection does not rerun the
    ''' range swap; the delegate passed in must be the one that was attached, or RemoveHandler
    ''' removes nothing.
    ''' </summary>
    Private Sub ChangeSelectedIndexWithoutTriggeringHandler(ByRef obj As ComboBox, _
                                                           ByVal newIndex As Integer, _
                                                          ByVal delegateMethod As EventHandler)

        RemoveHandler obj.SelectedIndexChanged, delegateMethod
        obj.SelectedIndex = newIndex
        AddHandler obj.SelectedIndexChanged, delegateMethod

    End Sub

    Private Sub changeRangeData()

        Try
            Dim tmpRow() As DataRow

            ' Reads the row for the current RangeRefID; if none exists, tmpRow(0) throws before
            ' any demod field is changed.
            tmpRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("ref_id='" & atd.demod.RangeRefID & "'")
            atd.demod.DemodData = tmpRow(0)("data")
            atd.demod.dbDemodData = tmpRow(0)("dbData")
            atd.demod.m_xPointData = tmpRow(0)("xPointData")

            ' Range is derived from RangeRefID rather than stored in the row, using the carrier
            ' frequency formula.
            atd.demod.Range = GetCorrectRange(atd.demod.RangeRefID)

            ' A null CurrentData leaves the previous range's current data in place.
            If tmpRow(0)("CurrentData") IsNot DBNull.Value Then
                atd.demod.CurrentData = tmpRow(0)("CurrentData")
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub UpdateChartForRangeSwap(ByRef chart As C1Chart)

        Try
            ' The X axis maximum is set to the new range before the points are reloaded, and the
            ' speed mode step below may override it.
            chart.ChartArea.AxisX.Max = atd.demod.Range

            RangeSwapDataPoints()
            RangeSwap_AdjustForSpeedMode()

            'Peak Name Series chart cursor info
            If _chartLineChart_VLine.X.Item(0) > chart.ChartArea.AxisX.Max Then
                _chartLineChart_VLine.X.Item(0) = chart.ChartArea.AxisX.Max / 2
                _chartLineChart_VLine.X.Item(1) = chart.ChartArea.AxisX.Max / 2
            End If

            ' The Y axis maximum is taken from the vertical cursor line's MaxY.
            chart.ChartArea.AxisY.Max = _chartLineChart_VLine.MaxY

            Dim maxValue As Single = 0.0F
            For i As Integer = 0 To atd.demod.DemodData.Length - 1
                If atd.demod.DemodData(i) > maxValue Then
                    maxValue = atd.demod.DemodData(i)
                End If
            Next

            ' The grids are refreshed after the cursor may have moved, so they show the moved
            ' position.
            UpdateCursorGrid()
            UpdateGridAlarms()
            chart.Refresh()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' num is the upper bound, so both arrays hold num plus one points, matching the length of the
    ''' source data.
    ''' </summary>
    Private Sub RangeSwapDataPoints()

        Try
            Dim i As Single  ' increment counter

            ' clear existing data
            _chartLineChart_Spectrum.X.Clear()
            _chartLineChart_Spectrum.Y.Clear()

            ' get number of elements
            Dim num As Long = atd.demod.DemodData.GetUpperBound(0)

            ' create temporary arrays
            Dim tmpX(num) As Single
            Dim tmpY(num) As Single
            Dim demodDataarr() As Single

            'use the dB data when dB is selected
            If optDB.Checked Then
                ' The dB and linear arrays are assumed to have at least as many elements as
                ' DemodData, since num comes from DemodData.
                demodDataarr = atd.demod.dbDemodData
            Else
                demodDataarr = atd.demod.DemodData
            End If

            ' assign y-axis data
            For i = 0 To num
                tmpY(i) = demodDataarr(i)
            Next

            ' assign x-axis data
            Dim xPointData As Array = atd.demod.m_xPointData
            For i = 0 To num
                ' X values come from the first row of the two-dimensional xPointData array, at the
                ' same index as the Y value.
                tmpX(i) = xPointData(0, i)
            Next

            ' compile data into chart
            _chartLineChart_Spectrum.X.CopyDataIn(tmpX)
            _chartLineChart_Spectrum.Y.CopyDataIn(tmpY)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when RangeSwapCheckSpeedMode returns True. It then shows the full X span and sets
    ''' the speed multiplier to 1 for Hz or 60 for RPM, so 25 Hz is shown as 1500.
    ''' </summary>
    Private Sub RangeSwap_AdjustForSpeedMode()

        Try

            If _demodCalculations.RangeSwapCheckSpeedMode(_chartLineChart_Spectrum, _chartLineChart_VLine) Then
                chart.ChartArea.AxisX.Min = 0.0
                chart.ChartArea.AxisX.Max = _chartLineChart_Spectrum.MaxX
                _chartLineChart_HLine.X.Item(1) = _chartLineChart_Spectrum.MaxX

                If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Frequency (Hz)")
                    _speedmultiplier = 1
                Else
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Speed (RPM)")
                    _speedmultiplier = 60
                End If

                ' Zoom is applied before centering on the cursor and before the scroll bar is
                ' synced, so the slider matches the final axis view.
                _chartingObj.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), CboScale.SelectedIndex)
                _chartingObj.CenterAxisOnPoint(chart, _chartLineChart_VLine.X.Item(0), atd.demod.Spec.chGroup_Prm, 0)

                _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart)
                _chartingObj.SetAxisAnnoFormat(chart.ChartArea.AxisY)
                Dim AlarmGrid = GridAlarms.ActiveSheet
                Dim temp() As String
                Dim i As Short
                With AlarmGrid
                    ' Column 0 is skipped. Each other column's Tag holds a string array whose
                    ' first three values are rescaled into rows 1, 2 and 6; "12.5" with multiplier
                    ' 60 becomes "750", with at most three decimals.
                    For i = 1 To .Columns.Count - 1
                        temp = CType(AlarmGrid.Columns(i).Tag, String())
                        AlarmGrid.Cells(1, i).Text = Format((Val(temp(0)) * _speedmultiplier), "0.###")
                        AlarmGrid.Cells(2, i).Text = Format((Val(temp(1)) * _speedmultiplier), "0.###")
                        AlarmGrid.Cells(6, i).Text = Format((Val(temp(2)) * _speedmultiplier), "0.###")
                    Next
                End With
                ' SetAlarmGrid runs after the rescaled cells are written.
                SetAlarmGrid()
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

#End Region

End Class
