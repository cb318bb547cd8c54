' Shows a current time-domain eccentricity result for the active test data (atd) as a three-trace
' chart with a legend, a grid of RMS totals and a nameplate panel. FormInitialize must run after
' atd is set. It builds the menus, runs the Eccen calculation, copies the RMS totals into
' atd.eccen.TD and the grid, and has EccentricityGraphs draw the chart and legend. It then caches
' the first three series of the primary chart group, which the I1–I3 checkboxes show or hide. The
' scale combo and the horizontal scrollbar together set the X-axis window, and both are ignored
' until isFormInitialize becomes True. Printing refills atd.eccen.TD.dsChartXML, created near the
' end of FormInitialize, before handing the charts, grids and dataset to the report object.
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports ZenroLin
Imports belmemex.util

''' <summary>
''' Implementing ISaveTestData lets the corrections dialog be given this form as the object that
''' saves the test.
''' </summary>
Public Class FormEccenTD
    Implements ISaveTestData

    ''' <summary>
    ''' Set to True only near the end of a successful FormInitialize. Until then the scroll and zoom
    ''' handlers do nothing, so setting the combo and slider during setup does not re-zoom the
    ''' chart. It is also handed to DisplayUpdater.UpdateEccen.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _eccenGraphs As EccentricityGraphs
    ''' <summary>
    ''' Created in FormInitialize and reused by DisplayChanged, so DisplayChanged needs
    ''' FormInitialize to have run first.
    ''' </summary>
    Private eccen As Global.Emax.belmemex.emax.calculations.Eccen
    Private Pdo As Object                       'BelmemexObject Reference
    Private Report As Object                    'Reporting Class Reference
    ''' <summary>
    ''' Held as Object, so every call on it is resolved at run time. It is set from _refs in the
    ''' constructor and set again from UI in FormInitialize.
    ''' </summary>
    Private _chartingRef As Object
    Friend assemblyLocation As String          'Assembly Location String
    ''' <summary>
    ''' Assigned in InitializeNamePlateData as the first control of the generated nameplate panel.
    ''' Printing and translation read it from there.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' The three trace series are read from the primary chart group at indices 0, 1 and 2. They are
    ''' re-read after every redraw so the checkboxes act on the series currently in the chart.
    ''' </summary>
    Private cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I3 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' The legend's matching series, whose LegendEntry follows the same checkboxes as the chart
    ''' traces.
    ''' </summary>
    Private cLinelegend_I1 As ChartDataSeries
    Private cLinelegend_I2 As ChartDataSeries
    Private cLinelegend_I3 As ChartDataSeries
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    ''' <summary>
    ''' The only menu strip that initMenu fills and adds to the form's controls.
    ''' </summary>
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary>
    ''' Only stores references and builds helper objects here. atd must be assigned and
    ''' FormInitialize called before the form shows any data.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        InitializeComponent()
        _eccenGraphs = New EccentricityGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

#Region "Properties"
    'Form Assembly Location
    WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property
    'Form BelmemexObject Reference
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub

    'Form Reporting Class Reference
    WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            Report = Value
        End Set
    End Property

    ''' <summary>
    ''' initMenu and the calculations read atd.com and atd.eccen, so this must be set before
    ''' FormInitialize.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Always returns True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
#Region "Menu Functions"

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' Records this form, by its hash code, as the selected form in the UI, and sets the active
        ' selection group.
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Window menus. Several helpers receive Me and atd,
    ''' so atd must already be set.
    ''' </summary>
    Private Sub initMenu()

        'File Menu
        Dim FileMenu As ToolStripMenuItem = CType(menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)
        Dim showInClipBoard As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
        Dim saveDataAs As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf Me.saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf Me.SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf Me.SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmap As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf Me.saveBitmapMenu_Click))
        Dim printPreview As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf Me.printPreviewMenu_Click))
        Dim print As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf Me.printMenu_Click))
        Dim saveAsExcel As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf Me.saveAsExcelMenu_Click))
        Dim FileClose As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf Me.closeMenu_Click), Keys.Control Or Keys.X)
        Dim FileCloseAll As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf Me.closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)
        With FileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveDataAs)
            .Add(saveBitmap)
            .Add(New ToolStripSeparator())
            .Add(printPreview)
            .Add(print)
            .Add(New ToolStripSeparator())
            .Add(FileClose)
            .Add(FileCloseAll)
        End With
        ' Called once both public save items have been assigned, since the helper receives this
        ' form with its save menus in place.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        'Edit Menu
        Dim EditMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
        Dim Notes As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf Me.NotesMenu_Click), Keys.Control Or Keys.M)
        With EditMenu.DropDownItems
            .Add(Notes)
        End With

        'View Menu
        ViewMenu = CType(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)
        ' The form ID passed to the View-menu builder is chosen from the test type ID. The same
        ' lookup is used for the window list and the drag-drop call.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.eccen.TD.FormID(atd.com.m_TestTypeId))
        'Options Menu
        Dim OptionsMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)
        Dim correctData As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf Me.CorrectDisplayedDataMenu_click))
        With OptionsMenu.DropDownItems
            .Add(correctData)
            .Add(New ToolStripSeparator())
        End With
        ' BaselineMenu is assigned before CreateSetBaseLineMenu is called with Me.
        BaselineMenu = CType(OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        CreateSetBaseLineMenu(Me, atd)
        Dim GraphLineStyle As ToolStripMenuItem = CType(OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf Me.ShowPatternsMenu_Click))
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf Me.ShowMarkersMenu_Click))
        With GraphLineStyle.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With
        menuBar.Items.Add(WindowsMenu)
        ' Registers this form in the shared window lists. Clicks on those entries come back
        ' through windowItem_Click.
        AddWindowItemToAll(Me, atd, atd.eccen.TD.FormID(atd.com.m_TestTypeId))

        ' The strip must be in Controls to be displayed. Setting it as MainMenuStrip ties the
        ' form's shortcut keys to it.
        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        MainMenuStrip = New MenuStrip
    End Sub
    ' Begin File Menu Event Handlers
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Copies series 0 to 3 of the primary chart group into an off-screen spread, then writes that
    ''' spread as an Excel file. A failed save is reported in a message box.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim save As New FarPoint.Win.Spread.FpSpread
            Dim saveDialog As New SaveFileDialog
            saveDialog.DefaultExt = "xml"
            saveDialog.CheckFileExists = False
            saveDialog.InitialDirectory = UI.GetFileSaveLocation
            saveDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveDialog.Title = MultiLang.Translate("Save Data")
            ' The suggested name is "data_" plus a 14-digit year-to-second timestamp and ".xls",
            ' so repeated saves do not propose the same name.
            saveDialog.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If (saveDialog.ShowDialog() = DialogResult.OK) Then
                UI.UpdateDefaultSaveLocation(saveDialog.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, save, chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If Not save.SaveExcel(saveDialog.FileName) Then MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim Title As String = Me.Text
            ' When the caption contains exactly one "|", only the trimmed right-hand part becomes
            ' the image header, so "Motor A | Current" gives "Current". Any other caption is used
            ' whole.
            Dim words() As String = Title.Split("|")
            If words.Length = 2 Then
                Title = words(1).Trim
            End If
            chart.Header.Text = Title
            chart.Header.Visible = True
            ' The save dialog belongs to the charting component, which is late-bound. Any
            ' exception in this handler is caught and dropped.
            _chartingRef.saveChartToFileDialog(chart, Title)
            chart.Header.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Shared by Print and Print Preview. Clear removes the rows from every table in dsChartXML but
    ''' keeps the tables, so repeated prints start empty instead of piling up rows. The fill order
    ''' matters: UpdateGraphInfo writes into the row that AddGraphInfo adds.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        atd.eccen.TD.dsChartXML.Clear()
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        UpdateGraphInfo()

        ' Passes the report object the chart, the legend, the nameplate grid and the RMS grid,
        ' each run through PrintingPreparation, together with the filled dataset and the preview
        ' flag.
        Report.showCurrentTimeDomainReport(PrintingPreparation.PrepareChart(chart), PrintingPreparation.PrepareChart(ChartLegend), PrintingPreparation.PrepareGrid(gridNamePlate, False, False), PrintingPreparation.PrepareGrid(gridRMS, True, False), atd.eccen.TD.dsChartXML, IsPreview)


    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Set before Close so that Form_Closed releases the child forms.
        atd.com.CloseAll = True
        Me.Close()

    End Sub
    ' Begin Edit Menu Event Handlers
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Fills a composeDiagnosticMsg from atd.com, with message type 1, and passes it by name to
        ' the late-bound Messaging component. Any exception is caught without a message.
        Dim MessagingRef As Object

        Dim _Args As New methodInterfaceObjects.composeDiagnosticMsg
        Try
            MessagingRef = UI.getComponentRef("Messaging")
            _Args.AssetOrgSite = atd.com.m_AssetOrgSite
            _Args.MsgTypeId = 1
            _Args.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            _Args.TestTypeID = CType(atd.com.m_TestTypeId, BelmemexTestTypes)
            _Args.AssetName = atd.com.m_AssetName
            _Args.AssetUUID = atd.com.m_AssetUUID
            MessagingRef.methodInterface("composeDiagnosticMsg", _Args)
        Catch ex As Exception

        End Try
    End Sub
    ' End Edit Menu Event Handlers

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        ' When the active selection's tech_type_id is 9, shows "Not Available" and opens no
        ' dialog.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The dialog is given this form both as its ISaveTestData and as its parent, and is
        ' initialized before it is shown modally. A form shown with ShowDialog is not disposed on
        ' close, so Dispose is called after it returns.
        Dim CorrectionsForm As New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
        CorrectionsForm.SetActiveTestData = atd
        CorrectionsForm.SetParentForm = Me
        CorrectionsForm.setUiRef(UI)
        CorrectionsForm.SetAssemblyLocation = assemblyLocation
        CorrectionsForm.FormInitialize()
        CorrectionsForm.StartPosition = FormStartPosition.CenterParent
        CorrectionsForm.ShowDialog(Me)
        CorrectionsForm.Dispose()
    End Sub
    ''' <summary>
    ''' Re-runs the shared eccentricity display update and then marks atd as unsaved, so the changes
    ''' count as pending until saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateEccen(atd, isFormInitialize)
        FormControlSharedMethods.setDataSaved(atd, False)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Flips Checked; the callers read the new value right after.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Toggles the item first, then applies the new Checked state to series 0 to 3 of the primary
    ''' group on both the chart and the legend. It refreshes both so they match.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.eccen.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.eccen.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.eccen.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.eccen.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Uses the clicked item's text, read late-bound from sender, to pick which form to bring
        ' to the front.
        ClsFormControlUtil.SendFormToFront(atd, sender.text)
    End Sub

    Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        ' Child forms are released only when the close came from Close All.
        If atd.com.CloseAll Then FormControlSharedMethods.ReleaseChildren(atd)
    End Sub
#End Region
    Public Sub showForm()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Returns True after full setup. If CalcEccenTimeDomain fails, Exit Function returns the
    ''' default False and isFormInitialize stays False, leaving the scroll and zoom handlers
    ''' inactive. The RMS grid is set up first because InitGridSpectrum later writes into its cells.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            Spreads.defaultGridSetup(gridRMS, FarPoint.Win.Spread.OperationMode.ReadOnly)
            initMenu()
            AddContextMenus()
            _chartingRef = UI.getComponentRef("Charting")
            With Me
                ' The calculator gets a fresh reference object built from UI, along with atd.
                eccen = New Global.Emax.belmemex.emax.calculations.Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
            End With

            If Not eccen.CalcEccenTimeDomain() Then Exit Function
            ' Totals must be copied into atd.eccen.TD before InitGridSpectrum formats them.
            GetResultsArrayData()
            InitGridSpectrum()
            _eccenGraphs.TimeDomain(chart, Me.ChartLegend, atd.eccen)

            Dim tmpChartGroupSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim tmpLegendGroupSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            tmpChartGroupSeries = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList
            ' Index 0, 1 and 2 are bound to chkI1, chkI2 and chkI3 in ChgSeriesStatus.
            cLineChart_I1 = tmpChartGroupSeries(0)
            cLineChart_I2 = tmpChartGroupSeries(1)
            cLineChart_I3 = tmpChartGroupSeries(2)
            'Retrieve legend traces for the specified chart group
            tmpLegendGroupSeries = Me.ChartLegend.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = tmpLegendGroupSeries(0)
            cLinelegend_I2 = tmpLegendGroupSeries(1)
            cLinelegend_I3 = tmpLegendGroupSeries(2)
            'Fill the scalecboBox 
            cboScale.Items.Add(MultiLang.Translate("Full"))
            Dim q As Integer
            ' Index 0 is "Full" and index q is "x 2^q" for q from 1 to 8. So index 2 is "x 4" and
            ' index 7 is "x 128".
            For q = 1 To 8
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ q))
            Next
            ' AutoLeft tests open at "x 4" and all other test types at "x 128". Because
            ' isFormInitialize is still False, the change handler skips its zoom, so SetSlider
            ' applies the zoom here instead.
            If atd.com.m_TestTypeId = BelmemexTestTypes.AutoLeft Then
                cboScale.SelectedIndex = 2
            Else
                cboScale.SelectedIndex = 7
            End If

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' Runs after SetSlider so the scroll range is computed from the zoomed axis width.
            ResetHorizontalScroll()

            'Initialize Probe Setting Data
            InitializeNamePlateData()

            ' Each change to True raises CheckedChanged, whose handler needs the cached series, so
            ' the series are read above first.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True

            ' Probe text is looked up against the server probe dataset of the active selection.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, UI.activeSelection.dsServerProbes)

            SetReportTitle(assemblyLocation, atd.eccen.TD, atd)

            ' Builds a fresh dataset for printing. The charting component creates in it the
            ' ReportInfo and GraphInfo tables that the print helpers fill.
            atd.eccen.TD.dsChartXML = New DataSet("CurrentTimeDomain")
            _chartingRef.CreateChartDataSet(atd.eccen.TD.dsChartXML)
            ' From here on, scroll and combo changes reach the chart.
            isFormInitialize = True


            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridRMS)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.eccen.TD.FormID(atd.com.m_TestTypeId)

            ' Starts the condition-code control, whose health values are later read by
            ' AddChartInfo.
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Sets the scroll maximum to the number of view widths in the data, times 10, based on the
    ''' data's largest X. For example, a MaxX of 1.0 and a view of 0.25 gives 40. A MaxX of 1.0 and
    ''' a view of 0.3 gives 33.33, which is rounded to 33 because Maximum is an Integer.
    ''' </summary>
    Private Sub ResetHorizontalScroll()
        Me.ScrollHChart.Maximum = GetDataMaxX() / GetViewingRange() * 10
        Me.ScrollHChart.SmallChange = 1
        Me.ScrollHChart.LargeChange = 2
    End Sub
    Private Function GetViewingRange() As Double
        ' The current X window width, taken from the axis limits.
        Return chart.ChartArea.AxisX.Max - chart.ChartArea.AxisX.Min
    End Function
    ''' <summary>
    ''' Re-runs the FormInitialize calculation and redraw path after the data changes. It then
    ''' re-binds the cached series and re-applies the checkbox state so the redrawn traces follow
    ''' the boxes. Any exception is caught and dropped, leaving the previous display.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            If Not eccen.CalcEccenTimeDomain() Then Exit Sub
            GetResultsArrayData()
            InitGridSpectrum()
            _eccenGraphs.TimeDomain(chart, Me.ChartLegend, atd.eccen)

            Dim tmpChartGroupSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim tmpLegendGroupSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            tmpChartGroupSeries = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = tmpChartGroupSeries(0)
            cLineChart_I2 = tmpChartGroupSeries(1)
            cLineChart_I3 = tmpChartGroupSeries(2)
            'Retrieve legend traces for the specified chart group
            tmpLegendGroupSeries = Me.ChartLegend.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = tmpLegendGroupSeries(0)
            cLinelegend_I2 = tmpLegendGroupSeries(1)
            cLinelegend_I3 = tmpLegendGroupSeries(2)

            setLinesToShow()
            ' With isFormInitialize True, a change of index here fires the combo handler, which
            ' zooms and stores ScaleIndex before SetSlider runs.
            cboScale.SelectedIndex = 2
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, Nothing)

            ' Updates the existing probe row in the print dataset instead of adding a new one.
            _chartingRef.EditChartInfo(atd.eccen.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each call sets the series from the box's current Checked value, so the repeated call ends in
    ''' the same state as a single one.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chk() As CheckBox = New CheckBox() {chkI1, chkI2, chkI3}
        Dim i As Short
        For i = 0 To chk.GetUpperBound(0)
            ChgSeriesStatus(chk(i))
            ChgSeriesStatus(chk(i))
        Next
    End Sub

    Private Sub InitializeNamePlateData()
        Try
            ' The generated panel is docked to fill PanelNP, and its first child control is kept
            ' as the nameplate grid.
            Dim np As System.Windows.Forms.Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
            gridNamePlate = np.Controls(0)
            PanelNP.Controls.Add(np)
            np.Dock = System.Windows.Forms.DockStyle.Fill
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Adds seven Name/Display_Name/Value rows. Their display labels come from row 0 of the report
    ''' definition's DataAnalysis_Header table. An exception stops the run and keeps whatever rows
    ''' were already added.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dtReportInfo As DataTable = atd.eccen.TD.dsChartXML.Tables("ReportInfo")
            Dim drReportInfo As DataRow
            Dim dsReportDef As DataSet = Report.getReportLabelDef
            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "Title"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim reportTitle As String = Global.Emax.belmemex.emax.ReportTitle.Generate(assemblyLocation, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' Gives, for example, "<short title> (<asset name> - <test time>)".
            drReportInfo("Value") = reportTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "TestName"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("TestName")
            drReportInfo("Value") = Global.Emax.belmemex.emax.ReportTitle.Generate(assemblyLocation, atd.eccen.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "Reporter"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            drReportInfo("Value") = atd.com.m_AgentName
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "CreatedDate"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' CreatedDate is the print date as MM/dd/yyyy, while TestDate below is the stored
            ' display string.
            drReportInfo("Value") = Format(Now, "MM/dd/yyyy")
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "TestDate"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            drReportInfo("Value") = atd.com.m_GMTDisplayTestDateTime
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "AssetName"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            drReportInfo("Value") = atd.com.m_AssetName
            dtReportInfo.Rows.Add(drReportInfo)

            drReportInfo = dtReportInfo.NewRow
            drReportInfo("Name") = "AssetLocation"
            drReportInfo("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            drReportInfo("Value") = atd.com.m_AssetLocation
            dtReportInfo.Rows.Add(drReportInfo)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the probe row and then a Health Level row. When the health level ID is not -1, the row
    ''' shows the health name in the stored health colour; otherwise it shows the control's
    ''' HealthLevelID.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.eccen.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

            If CDbl(atd.com.m_HealthLevelID) <> -1 Then
                _chartingRef.AddChartInfo(atd.eccen.TD.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(atd.eccen.TD.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a single GraphInfo row, which UpdateGraphInfo then addresses as row 0. Its Scale is
    ''' left empty here for UpdateGraphInfo to fill.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim dtGraphInfo As DataTable = atd.eccen.TD.dsChartXML.Tables("GraphInfo")
            Dim drGraphInfo As DataRow
            Dim dsReportDef As DataSet = Report.getReportLabelDef

            drGraphInfo = dtGraphInfo.NewRow
            drGraphInfo("ShowGraph") = "True"
            drGraphInfo("Name") = "Current Time Domain"
            drGraphInfo("Type") = "XYPlot"
            drGraphInfo("Displayed_Data") = ""
            drGraphInfo("Scale_Display_Name") = dsReportDef.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            drGraphInfo("Scale") = ""
            dtGraphInfo.Rows.Add(drGraphInfo)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UpdateGraphInfo()
        Try
            Dim dtGraphInfo As DataTable = atd.eccen.TD.dsChartXML.Tables("GraphInfo")
            ' The "Full" entry at index 0 prints as a blank scale, and any other entry prints its
            ' combo text, such as "x 4".
            If cboScale.SelectedIndex = 0 Then
                dtGraphInfo.Rows(0)("Scale") = ""
            Else
                dtGraphInfo.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        ' Ignored until FormInitialize finishes, so the scrollbar's value changes during setup do
        ' not move the axis.
        If isFormInitialize = True Then HandleHorizontalScroll()
    End Sub
    Private Function GetDataMaxX() As Double
        GetDataMaxX = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.MaxX
    End Function
    Private Function GetDataMinX() As Double
        GetDataMinX = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.MinX
    End Function
    ''' <summary>
    ''' Maps the scroll position to an X window of the current width. The usable steps are Maximum
    ''' minus 2, and the window start can travel over the data span minus the view width. For
    ''' example, with MinX 0, MaxX 1.0, a view of 0.25 and a Maximum of 40, there are 38 steps over
    ''' 0.75. Value 19 then gives a window from 0.375 to 0.625, and Value 38 gives 0.75 to 1.0. Both
    ''' ends are clamped to the data bounds.
    ''' </summary>
    Private Sub HandleHorizontalScroll()
        Dim ViewableRange As Double
        Dim viewableEnd, viewableStart As Double
        Dim ScrollMax As Double
        Dim MaxX As Double = GetDataMaxX()
        Dim MinX As Double = GetDataMinX()

        ScrollMax = ScrollHChart.Maximum - (ScrollHChart.SmallChange + 1)
        ' When there are no usable steps, only a debug line is written and the axis stays as it
        ' is.
        If ScrollMax > 0 Then

            ViewableRange = MaxX - GetViewingRange() - MinX
            Dim IncrementPerScrollLine As Double = (ViewableRange / ScrollMax)
            viewableStart = IncrementPerScrollLine * ScrollHChart.Value + MinX
            viewableEnd = viewableStart + GetViewingRange()
            chart.ChartArea.AxisX.Min = Math.Max(viewableStart, MinX)
            chart.ChartArea.AxisX.Max = Math.Min(viewableEnd, MaxX)
        Else
            Debug.WriteLine("Was about to divide by 0 with SliderMax in Charting.SliderScroll()")
        End If
    End Sub
    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If isFormInitialize = True Then
            ' Zooms to the selected scale through the charting component and stores the index in
            ' atd.eccen.TD, but only after initialization.
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.eccen.TD.ScaleIndex = sender.SelectedIndex
        End If
    End Sub
    'Show and Hide Left Line Series
    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' Maps the checkbox by its Name to one trace and its legend entry. A checked box shows the
    ''' trace and keeps the legend entry; a cleared box hides both. Any other name changes nothing.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim val As Boolean = c.Checked
        Dim s As C1.Win.C1Chart.SeriesDisplayEnum = SeriesDisplayEnum.Hide
        If val = True Then
            s = SeriesDisplayEnum.Show
        End If

        Select Case c.Name
            Case "chkI1"
                cLineChart_I1.Display = s
                cLinelegend_I1.LegendEntry = val
            Case "chkI2"
                cLineChart_I2.Display = s
                cLinelegend_I2.LegendEntry = val
            Case "chkI3"
                cLineChart_I3.Display = s
                cLinelegend_I3.LegendEntry = val
        End Select

    End Sub
    ''' <summary>
    ''' Copies the three phase RMS totals, their average and the imbalance from atd.com.vType into
    ''' the time-domain result fields.
    ''' </summary>
    Private Sub GetResultsArrayData()
        atd.eccen.TD.CurrentTotRMS1_TimeDomain = atd.com.vType.CurrentTotRMS1_32
        atd.eccen.TD.CurrentTotRMS2_TimeDomain = atd.com.vType.CurrentTotRMS2_36
        atd.eccen.TD.CurrentTotRMS3_TimeDomain = atd.com.vType.CurrentTotRMS3_40
        atd.eccen.TD.CurrentTotRMSAvg_TimeDomain = atd.com.vType.CurrentTotRMSavg_44
        atd.eccen.TD.CurrentTotRMSImbal_TimeDomain = atd.com.vType.CurrentTotRMSImbal_106
    End Sub

#Region "Grid Functions"

    ''' <summary>
    ''' Writes rows 1 to 5 of column 1 in the order phase 1, phase 2, phase 3, average, imbalance.
    ''' The "#.00" format gives two decimals with no leading zero, so 12.345 becomes "12.35" and 0.5
    ''' becomes ".50".
    ''' </summary>
    Private Sub InitGridSpectrum()
        Dim s As FarPoint.Win.Spread.SheetView = gridRMS.ActiveSheet

        s.Cells.Item(1, 1).Text = Format(atd.eccen.TD.CurrentTotRMS1_TimeDomain, "#.00")
        s.Cells.Item(2, 1).Text = Format(atd.eccen.TD.CurrentTotRMS2_TimeDomain, "#.00")
        s.Cells.Item(3, 1).Text = Format(atd.eccen.TD.CurrentTotRMS3_TimeDomain, "#.00")
        s.Cells.Item(4, 1).Text = Format(atd.eccen.TD.CurrentTotRMSAvg_TimeDomain, "#.00")
        s.Cells.Item(5, 1).Text = Format(atd.eccen.TD.CurrentTotRMSImbal_TimeDomain, "#.00")
    End Sub
#End Region

#Region "Menu Functions"

    ''' <summary>
    ''' "Show All" starts checked to match the initial layout, in which every panel is visible.
    ''' </summary>
    Public Sub AddContextMenus()
        Try

            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()
        ' The guard keeps a second Show All from growing the form again. For example, with a right
        ' panel 200 wide and top and bottom panels 80 and 120 high, the form grows by 200 in each
        ' direction.
        If ctxtMenuShowAll.Checked Then Exit Sub
        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width += PanelRight.Width
        Me.Height += PanelTop.Height + PanelBottom.Height

    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        ' The opposite of MenuShowAll: hides the panels and shrinks the form by the same amounts.
        ' The guard stops it shrinking twice.
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width -= PanelRight.Width
        Me.Height -= PanelTop.Height + PanelBottom.Height
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chart.Click
        ' Clicking the chart brings this child form to the front.
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
#End Region

    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles chart.MouseMove
        If e.Button = MouseButtons.Left Then
            ' A left-button drag starts a chart drag-drop when Ctrl is held or the cursor is over
            ' the data area. The current scale index travels with it.
            If (Control.ModifierKeys = Keys.Control) Or (chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.DataArea) Then
                Dim charts(1) As C1Chart
                charts(0) = chart
                charts(1) = ChartLegend
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.eccen.TD.FormID(atd.com.m_TestTypeId), atd.eccen.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Wraps atd in SaveEccentricityData and hands it to SaveTest. It reports True whatever
        ' SaveTest does.
        SaveTest(New SaveEccentricityData(atd))
        Return True
    End Function

#Region "Resize Event"
    ''' <summary>
    ''' Axis tick units saved on going from Normal to Maximized and put back on returning to Normal.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    ''' <summary>
    ''' Starts as Minimized, so the first resize only records the state. A trip such as Maximized,
    ''' then Minimized, then Normal also restores nothing, because the last state seen before Normal
    ''' is Minimized.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    Private Sub FormEccenTD_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        If Me.WindowState <> LastWindowState Then
            If (Me.WindowState = FormWindowState.Maximized) And (LastWindowState = FormWindowState.Normal) Then
                If (chart IsNot Nothing) Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            If (Me.WindowState = FormWindowState.Normal) And (LastWindowState = FormWindowState.Maximized) Then
                If (chart IsNot Nothing) Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    ' After the saved units are written back, automatic major, minor and origin
                    ' are switched on again for all three axes, and the form is repainted.
                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True

                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True

                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True

                    Me.Update()
                    Me.Refresh()
                End If
            End If

            ' Recorded only when the state changes, so ordinary resizes within one state skip all
            ' of this.
            LastWindowState = Me.WindowState
        End If
    End Sub
#End Region
End Class
