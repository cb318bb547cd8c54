' Builds this form's menu bar, prints the chart and grids through a report object, recalculates
' the demod spectrum, and switches the displayed spectrum between frequency ranges. Nearly every
' method reads or writes the shared active test data `atd`, so menu state, recalculation and range
' swapping all act on the same demod record. For a range swap, `changeRangeData` loads the chosen
' range's arrays and limit into `atd.demod`, then `UpdateChartForRangeSwap` redraws. That redraw
' sets the axis, replaces the series points, clamps the cursors and refreshes the grids, in that
' order. `CreateRangeComboBox` fills the range selector and attaches its change handler only after
' setting the initial selection.
#Region "Imports"

Imports System.ComponentModel

Imports C1.Win.C1Chart

Imports Emax.belmemex.util.Scaling
Imports Emax.belmemex.util
Imports belmemex.util
Imports ZenroLin.clsChartAxisLimitsUserPref
Imports ZenroLin.belmemex.emax
Imports ZenroLin.frmActiveTestData
Imports ZenroLin.clsUserInfo

#End Region

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "DataMembers"


#End Region

#Region "Properties"

    ''' <summary>
    ''' Stores the assembly path that `CorrectDisplayUpdated` later passes to
    ''' `DisplayUpdater.UpdateDemod`.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
    End Sub

    ''' <summary>
    ''' `print` calls `showDemodSpectrumReport` on this object, so it must be set before any print
    ''' or preview.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(value As Object)
            _reportObj = value
        End Set
    End Property

#End Region

#Region "Myself/Form Control Methods"

    ' Select Form on GotFocus
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' the SetFocus() method in 'childformcontrolexample.showForm()' causes
        ' a subsequent call to the base classes "UserControl's" OnGotFocus() method, 
        ' just after calling the child class overload of OnGotFocus();
        ' as if Focus were never successfully set to the child userControl.

        UI.openFormData.selectedForm = Me.GetHashCode()

        ' The form's hash code and group name mark it as the selected form; the base `OnGotFocus`
        ' is not called here.
        UI.activeFormSelectionGroup = Emax.name

    End Sub

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Builds File, Edit, View, Options and Windows menus in that order; the Options items read
    ''' menu state that the File section sets up first.
    ''' </summary>
    Private Sub initMenu()
        ' add the main submenus

        Dim FileMnu As ToolStripMenuItem
        ' The leading "&" makes the first character of the translated text the keyboard mnemonic.
        FileMnu = _menuBar.Items.Add("&" & MultiLang.Translate("File"))
        ' build the main file menu of this form
        Dim fMnu As ToolStripMenuItem
        fMnu = New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
        Dim bFile As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim pLayoutFileMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printFileMnu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim cFile As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
        Dim cfAll As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)

        ' add these sub menus to the main menu
        With FileMnu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(fMnu)
            .Add(bFile)
            .Add(New ToolStripSeparator())
            .Add(pLayoutFileMenu)
            .Add(printFileMnu)
            .Add(New ToolStripSeparator())
            .Add(cFile)
            .Add(cfAll)
        End With
        ' This must run before the recalculation items below, because their enabled state copies
        ' the inverse of `SaveTestDataMenu.Enabled` at build time.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        Dim EditMnu As ToolStripMenuItem
        EditMnu = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        ' build the main edit menu of this form
        Dim notesEdit As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)

        ' add these sub menus to the main menu
        With EditMnu.DropDownItems
            .Add(notesEdit)
        End With

        ViewMenu = _menuBar.Items.Add(MultiLang.Translate("View"))

        ' View buttons depend on the test name and the form ID of the spectrum results; if none
        ' are added, View and Windows are hidden further down.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, CType(atd.demod.Spec, ResultsBaseClass).FormID(atd.com.m_TestTypeId))


        Dim OptionsMnu As ToolStripMenuItem
        OptionsMnu = _menuBar.Items.Add(MultiLang.Translate("Options"))
        ' build the main edit menu of this form
        Dim updateSpeedByMnu As ToolStripMenuItem
        updateSpeedByMnu = OptionsMnu.DropDownItems.Add(MultiLang.Translate("Update Speed By"))
        Dim updateSpeedByPPmnu As New ToolStripMenuItem(MultiLang.Translate("Pole Pass"), Nothing, AddressOf CalcSpeedByPolePassMenu_click)
        Dim updateSpeedByMechMnu As New ToolStripMenuItem(MultiLang.Translate("Mechanical"), Nothing, AddressOf CalcSpeedByMechanicalMenu_click)
        ' add these sub menus to the main menu
        Dim assetClassId As Integer = AssetClassCheck.GetAssetClassId(_refs.Pdo, atd.com.m_as_type_code)
        With updateSpeedByMnu.DropDownItems

            ' Asset class 3 gets no Pole Pass speed option; the Mechanical option is added for
            ' every asset class.
            Select Case assetclassid
                Case 3
                    'do not update by pole pass atd.com.m_as_type_code = Devices etc
                Case Else

                    .Add(updateSpeedByPPmnu)
            End Select
            .Add(updateSpeedByMechMnu)
        End With

        ' if the atd.demod.currentrms object is = 0 then the display data is being used
        If atd.demod.CurrentRMS_1 <> 0 Then
            ' Offered only when `CurrentRMS_1` is nonzero, matching the note above about display
            ' data.
            Dim correctDisplayDataMnu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)

            With OptionsMnu.DropDownItems
                .Add(correctDisplayDataMnu)
            End With

            Select Case assetClassId
                Case 3
                    'do not update i.e.,  asCategoryId = Devices etc
                    ' no pct fla
                    ' no recalculate speed:  allows pct fla to be computed
                    ' no recalculate under speed
                Case Else
                    Select Case atd.com.m_AssetTypeID

                        ' Existing-speed recalculation is offered for asset types 1, 2, 3, 5, 6
                        ' and 7, and the nameplate-speed variant only for type 1.
                        Case "1", "2", "3", "5", "6", "7"    'asTypeName we only allow this for ac ac Motors, Generators turbines (without gear boxes)
                            _reCalcMenu = New ToolStripMenuItem(MultiLang.Translate("Recalculate by Existing Operating Speed"), Nothing, AddressOf RecalcDefaultBandPeaksMenu_click)
                            ' Enable the recalc menu.
                            With OptionsMnu.DropDownItems
                                .Add(_reCalcMenu)
                                ' Enabled only while Save Test Data is disabled, so recalculation
                                ' is available only when save is not currently offered.
                                _reCalcMenu.Enabled = (Not saveTestDataMenu.Enabled)

                            End With

                            If atd.com.m_AssetTypeID = 1 Then
                                'sngSpeed is originally from Nameplate data
                                _reCalcOriginalMenu = New ToolStripMenuItem(MultiLang.Translate("Recalculate to Original Nameplate Speed"), Nothing, AddressOf RecalcOriginalPeaksMenu_click)
                                With OptionsMnu.DropDownItems
                                    .Add(_reCalcOriginalMenu)
                                    _reCalcOriginalMenu.Enabled = (Not saveTestDataMenu.Enabled)
                                End With
                            End If


                    End Select

            End Select
        End If


        OptionsMnu.DropDownItems.Add(New ToolStripSeparator())
        BaselineMenu = OptionsMnu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        ' Fills the `BaselineMenu` item created on the previous line.
        CreateSetBaseLineMenu(Me, atd)

        ' Add the Windows Menu
        _menuBar.Items.Add(WindowsMenu)

        AddWindowItemToAll(Me, atd, CType(atd.demod.Spec, ResultsBaseClass).FormID(atd.com.m_TestTypeId))

        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If
        Controls.Add(_menuBar)
        MainMenuStrip = _menuBar

        MainMenuStrip = New MenuStrip()
    End Sub


    ''' <summary>
    ''' The Add/Update info calls refresh the chart and report text before the chart and grids are
    ''' prepared for the report.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)

        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        UpdateGraphInfo()

        Dim tempChart As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim tempLocGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate)
        Dim tempAlarmGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(GridAlarms, True)
        Dim tempCursorGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(GridCursor)

        ' Row hiding acts on the grid returned by `PrepareGrid`, not on `GridCursor` directly. A
        ' hidden vertical cursor hides rows 9 through 14, a hidden horizontal cursor hides row 8,
        ' and row 7 is hidden only when both are hidden.
        If _chartLineChart_VLine.Display <> SeriesDisplayEnum.Show Then
            tempCursorGrid.ActiveSheet.Rows(9, 14).Visible = False
        End If
        If _chartLineChart_HLine.Display <> SeriesDisplayEnum.Show Then
            tempCursorGrid.ActiveSheet.Rows(8).Visible = False
            If _chartLineChart_VLine.Display <> SeriesDisplayEnum.Show Then
                tempCursorGrid.ActiveSheet.Rows(7).Visible = False
            End If
        End If
        With atd.demod.Spec
            ' `IsPreview` is passed through so the report object chooses between preview and
            ' direct printing.
            _reportObj.showDemodSpectrumReport(tempChart, tempLocGrid, tempAlarmGrid, tempCursorGrid, .dsChart, IsPreview)

        End With

    End Sub

    ''' <summary>
    ''' After the display data is updated, the test is flagged as unsaved so the change must be
    ''' saved explicitly.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateDemod(atd, assemblyLocation)
        ' i am sure we want the user to have to save
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            ' Always True for this form.
            Return True
        End Get
    End Property

    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        ' The clicked window item's text is what identifies the form to bring to the front.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub


    ''' <summary>
    ''' Child forms are released only when the `CloseAll` flag is set on the test data.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        'Release all form to avoid orphans
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

#End Region

#Region "Display"

    Public Sub showForm()
        MyBase.Show()
    End Sub


    ''' <summary>
    ''' Reruns the spectrum calculation and stops silently if `CalcSpectrum` returns False. On
    ''' success it verifies percent FLA and recomputes the default band centers. When option 1 is
    ''' selected or percent FLA is above 150, it also re-edits the band alarms and saves the
    ''' nameplate change. The alarm grid, percent FLA and chart info are refreshed on every
    ''' successful calculation.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            Dim calcs As Global.Emax.belmemex.emax.calculations.Demod
            Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(UI)

            calcs = New Global.Emax.belmemex.emax.calculations.Demod(refs, atd, Nothing)

            If Not calcs.CalcSpectrum(True, False, Nothing, False) Then
                Exit Sub
            End If

            BandAlarmCalculations.verifyGoodCalculatePctFLA(atd)

            _bandAlarms.RecalcDefaultBandAlarmCenters()


            Dim sdd As SaveDemodData
            If atd.com.defOption1Selected _
                            Or atd.demod.Spec.bPercentFLAAbove150 Then
                ' use old band centers
                If _bandAlarms.RecalcAndEditDefaultBandAlarms(False) Then
                    If atd.demod.Spec.bPercentFLAAbove150 Then
                        ' Above 150 percent FLA the speed is set to zero instead of asking the
                        ' user to verify it.
                        atd.demod.Speed = 0
                    Else
                        atd.demod.Speed = calcs.UserVerifySpeed(Me)
                    End If
                    UpdateSpeedOnGui()
                End If

                ' This reset and the nameplate save happen whether or not
                ' `RecalcAndEditDefaultBandAlarms` returned True.
                atd.demod.Spec.bReCalcPeaks = False
                sdd = New SaveDemodData(atd)
                sdd.Update_Demod_NamePlateChange()
            End If
            SetAlarmGrid()

            UpdatePercentFLA()
            _chartingObj.EditChartInfo(atd.demod.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text)

        Catch ex As Exception
            ' Any exception is shown to the user and the remaining refresh steps are skipped.
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each item is a `ComboBox` used only as a holder: `Tag` keeps the `ref_id` and `Text` the
    ''' name, which `DisplayMember` shows. It returns True on success and the default False if an
    ''' exception is caught.
    ''' </summary>
    Private Function CreateRangeComboBox() As Boolean
        Try

            cboRange.Items.Clear()
            cboRange.Text = ""

            cboRange.DisplayMember = "Text"
            Dim selectedIndex As Short

            ' Enabled ranges are listed in ascending `ref_id` order. For example, with enabled ids
            ' 0, 1, 2 and `RangeRefID` 2, the selected index becomes 2.
            Dim r() As DataRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("enabled='1'", "ref_id ASC")

            ' If no range is enabled, only the row for the current `RangeRefID` is listed, so the
            ' selector still shows the active range.
            If r.Length = 0 Then
                r = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("ref_id='" & atd.demod.RangeRefID & "'")
            End If

            For Each row As DataRow In r
                Dim combo As New ComboBox
                combo.Tag = row.Item("ref_id")
                combo.Text = row.Item("name")
                cboRange.Items.Add(combo)
                If row.Item("ref_id") = atd.demod.RangeRefID Then
                    ' If no row matches `RangeRefID`, `selectedIndex` keeps its default of 0 and
                    ' the first item is selected.
                    selectedIndex = cboRange.Items.Count - 1
                End If
            Next

            ' work around to allow binding the correct range value but not allow the onbound event to change the value
            cboRange.SelectedIndex = selectedIndex

            ' The handler is attached only after the initial selection is set, so that selection
            ' does not trigger a range swap.
            AddHandler cboRange.SelectedIndexChanged, AddressOf cboRange_SelectedIndexChanged

            Return True
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' The range is the carrier frequency times the range id plus one; with a carrier frequency of
    ''' 100 and id 2, the result is 300. The value is also kept in `_selected_range`.
    ''' </summary>
    Private Function GetCorrectRange(ByVal cbox_selecteditem_tag As Short) As Integer
        _selected_range = atd.demod.CarrierFreq * (cbox_selecteditem_tag + 1)
        Return _selected_range
    End Function

    ''' <summary>
    ''' `RemoveHandler` matches the delegate by target and method, so the caller must pass the same
    ''' handler method that was attached.
    ''' </summary>
    Private Sub ChangeSelectedIndexWithoutTriggeringHandler(ByRef combo_box As ComboBox, combo_box_new_selected_index As Integer, ByVal delegate_method As EventHandler)
        RemoveHandler combo_box.SelectedIndexChanged, delegate_method 'Temporarily remove handler
        combo_box.SelectedIndex = combo_box_new_selected_index  'Change selection
        AddHandler combo_box.SelectedIndexChanged, delegate_method 'Reassign handler
    End Sub

    Private Sub changeRangeData()
        Try

            ' Expects a row for `RangeRefID`. If none exists, `r(0)` throws and the error is
            ' displayed before any `atd.demod` field is assigned.
            Dim r() As DataRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("ref_id='" & atd.demod.RangeRefID & "'")

            atd.demod.DemodData = r(0).Item("data")
            atd.demod.dbDemodData = r(0).Item("dbData")
            atd.demod.m_xPointData = r(0).Item("xPointData")
            atd.demod.Range = GetCorrectRange(atd.demod.RangeRefID)
            ' A null `CurrentData` column leaves the previously loaded current data in place.
            If Not r(0).Item("CurrentData") Is System.DBNull.Value Then
                atd.demod.CurrentData = r(0).Item("CurrentData")
            End If

        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Must run after the new X-axis maximum is set. A vertical cursor at or past the maximum moves
    ''' both of its points to half the maximum minus one; with a maximum of 400 that is 199. The
    ''' right end of the horizontal cursor is clipped to the maximum.
    ''' </summary>
    Private Sub SetCorrectMaxOnCursors()
        If _chartLineChart_VLine.X(0) >= chart.ChartArea.AxisX.Max Then
            _chartLineChart_VLine.X(0) = (chart.ChartArea.AxisX.Max / 2) - 1
            _chartLineChart_VLine.X(1) = (chart.ChartArea.AxisX.Max / 2) - 1
        End If

        If _chartLineChart_HLine.X(1) > chart.ChartArea.AxisX.Max Then
            _chartLineChart_HLine.X(1) = chart.ChartArea.AxisX.Max
        End If
    End Sub

    Private Sub UpdateChartForRangeSwap(ByRef c1_chart As C1.Win.C1Chart.C1Chart)
        Try

            ' The axis limit is set first because the cursor clamping below compares against it.
            c1_chart.ChartArea.AxisX.Max = atd.demod.Range

            RangeSwapDataPoints()

            RangeSwap_AdjustForSpeedMode()

            SetCorrectMaxOnCursors()

            ' The Y-axis maximum follows the vertical cursor's `MaxY` after the cursors have been
            ' repositioned.
            c1_chart.ChartArea.AxisY.Max = _chartLineChart_VLine.MaxY

            ' updates for range swapping
            UpdateCursorGrid()
            ' The grids are updated after the cursors are clamped, so they reflect the new cursor
            ' positions for this range.
            UpdateGridAlarms()

            c1_chart.Refresh()

        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the spectrum series with the current range's points. The point count comes from the
    ''' upper bound of `DemodData`, so `dbDemodData` and the first row of `m_xPointData` must be at
    ''' least that long.
    ''' </summary>
    Private Sub RangeSwapDataPoints()
        Try
            _chartLineChart_Spectrum.X.Clear()
            _chartLineChart_Spectrum.Y.Clear()

            Dim unb As Long = atd.demod.DemodData.GetUpperBound(0)
            Dim xData(unb) As Single
            Dim yData(unb) As Single
            Dim i As Single
            ' this allows using either current data or Dem_CEDAT data, 
            ' converting to a float for use in the chart point data (and used in Alarms Calcuations)

            Dim data() As Single
            ' The dB option plots `dbDemodData`; otherwise the linear `DemodData` is used.
            If optDB.Checked Then
                data = atd.demod.dbDemodData
            Else
                data = atd.demod.DemodData
            End If

            For i = 0 To unb
                yData(i) = data(i)
            Next

            For i = 0 To unb
                ' X values are taken from row 0 of the two-dimensional `m_xPointData` array.
                xData(i) = atd.demod.m_xPointData(0, i)
            Next

            ' Series points were cleared above, and these calls load the new arrays as the
            ' complete point set.
            _chartLineChart_Spectrum.X.CopyDataIn(xData)
            _chartLineChart_Spectrum.Y.CopyDataIn(yData)

        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


#End Region

End Class
