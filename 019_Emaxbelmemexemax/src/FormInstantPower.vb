' Shows one test's instantaneous power as a three-phase chart with a separate legend chart and a
' nameplate grid, and adds menus for saving, printing, correcting data and changing the layout.
' The caller sets the location, report and test data through the setters and ActiveTestData, then
' calls FormInitialize. FormInitialize builds the menus, draws both charts through PowerGraphs,
' caches the first three series of each chart's primary group and fills the zoom combo, and only
' then sets isFormInitialize so the zoom and scroll handlers start acting. The phase checkboxes
' route through ChgSeriesStatus, which keeps the plot series, the legend entries and the On/Off
' buttons in step. Printing rebuilds atd.power.Instant.dsChartXML from scratch each time, and
' DisplayChanged redraws the charts after corrections and reapplies the checkbox and zoom state.
Imports belmemexControls
Imports ZenroLin
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports C1.Win.C1Chart
Imports belmemex.util.exportDataExcel
Imports Newtonsoft
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports belmemex.util.ExportMainGrid
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util.printing.PrintingPreparation
Imports belmemex.util.formDialogs

Partial Public Class FormInstantPower
    Inherits belmemex.emax.ClsFormControlUtil
    Implements ISaveTestData
    ''' <summary>
    ''' Stays False until FormInitialize has cached the series and filled the zoom combo; the zoom
    ''' and scroll handlers do nothing while it is False.
    ''' </summary>
    Public isFormInitialize As Boolean
    Dim _pdo
    ''' <summary>
    ''' Reference to the "Charting" component taken in the constructor, and late bound. Every zoom,
    ''' slider, pattern, marker and chart-info call goes through it.
    ''' </summary>
    Dim _chartingRef
    ''' <summary>
    ''' Late-bound report object. AddReportInfo and AddGraphInfo read label definitions from it, and
    ''' print sends the finished report to it, so it must be set through setReportRef before either
    ''' runs.
    ''' </summary>
    Dim Report
    Dim TestSelection
    Dim _refs As ReferenceObjects
    Dim _powerGraphs As PowerGraphs
    Dim DialogInputResult As String
    Friend assemblyLocation As String
    ''' <summary>
    ''' Spread taken from the nameplate panel built in InitializeNamePlateData; print passes a
    ''' prepared copy of it to the report.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Series of the legend chart. ChgSeriesStatus switches only their LegendEntry, so hiding a
    ''' phase also removes it from the legend.
    ''' </summary>
    Dim cLinelegend_Phase1, cLinelegend_Phase2, cLinelegend_Phase3 As ChartDataSeries
    ''' <summary>
    ''' The first three series of the main chart's primary group, one per phase. FormInitialize and
    ''' DisplayChanged refill them after each redraw.
    ''' </summary>
    Dim cLine_Phase1, cLine_Phase2, cLine_Phase3 As ChartDataSeries
    Public SaveTestDataMenu As ToolStripMenuItem, SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem, ShowMarkersMenu As ToolStripMenuItem, HarmonicsMenu As ToolStripMenuItem, rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Starts as Minimized, so the first Resize while Normal only records the state and saves
    ''' nothing.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Axis unit sizes saved when the form goes from Normal to Maximized and written back when it
    ''' returns to Normal.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double

    ''' <summary>
    ''' The base class gets the same references first. The PowerGraphs helper and the charting
    ''' reference are created after InitializeComponent, and both are needed later by
    ''' FormInitialize.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        Me._refs = refs
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the reference as given; nothing else in this form reads it.
    ''' </summary>
    Sub setpdoRef(ByRef pdo)
        Me._pdo = pdo


    End Sub
    WriteOnly Property setReportRef
        Set(ByVal value)
            Report = value
        End Set
    End Property
    WriteOnly Property setTestSelectionRef
        Set(ByVal value)
            TestSelection = value
        End Set
    End Property
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value

        End Set
    End Property
    ''' <summary>
    ''' Always True, whatever the form's state.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Records this form's hash code as the selected form and this group's name as the active
    ''' selection group, so shared UI code can tell which form has focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = belmemex.emax.name
    End Sub
    ''' <summary>
    ''' Builds a fresh MenuStrip with File, Edit, View, Options and Windows menus. Item captions
    ''' pass through MultiLang, and the shortcuts are Ctrl+S for save test data, Ctrl+Alt+S for save
    ''' changed data, Ctrl+Shift+S for save data as, Ctrl+M for compose message, Ctrl+X for close
    ''' and Ctrl+Shift+X for close all.
    ''' </summary>
    Private Sub initMenu()
        '-------File Menu--------
        Dim FileMenu As ToolStripMenuItem = CType(menuBar.Items.Add("&" + MultiLang.Translate("File")), ToolStripMenuItem)
        Dim showinClipBoard As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
        Dim saveDataAs As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveGraphImageAs As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
        Dim pagePreview As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
        Dim pagePrint As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
        Dim saveAsExcel As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
        Dim close As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
        Dim closeAll As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)
        With FileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveDataAs)
            .Add(saveGraphImageAs)
            .Add(New ToolStripSeparator)
            .Add(pagePreview)
            .Add(pagePrint)
            .Add(New ToolStripSeparator)
            .Add(close)
            .Add(closeAll)
        End With

        ' Runs only after SaveTestDataMenu and SaveChangedDataMenu have been assigned, because it
        ' receives the whole form together with the test data.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        '-------Edit Menu--------
        Dim EditMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
        Dim composeMessage As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
        With EditMenu.DropDownItems
            .Add(composeMessage)
        End With
        '-------View Menu--------
        ViewMenu = CType(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)

        ' The View items are generated elsewhere, using the test's control definition name and
        ' this test type's form ID. Their count decides below whether the View and Windows menus
        ' stay visible.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.Instant.FormID(atd.com.m_TestTypeId))
        '-------Options Menu------ 
        Dim OptMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)
        Dim correctDisplayedData As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        With OptMenu.DropDownItems
            .Add(correctDisplayedData)
        End With
        OptMenu.DropDownItems.Add(New ToolStripSeparator)
        BaselineMenu = CType(OptMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        ' Fills BaselineMenu, so BaselineMenu must already be added to the Options menu when this
        ' runs.
        CreateSetBaseLineMenu(Me, atd)

        Dim GraphLineStyle As ToolStripMenuItem = CType(OptMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
        With GraphLineStyle.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With
        '--------Windows Menu--------
        menuBar.Items.Add(WindowsMenu)
        ' Adds a window entry for this form to every open form of the test. windowItem_Click
        ' handles clicks on those entries.
        Me.AddWindowItemToAll(Me, atd, atd.power.Instant.FormID(atd.com.m_TestTypeId))
        'If there are no open tests from the test perspective, then hide the view and windows menus
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If
        ' The strip is shown by adding it to Controls. MainMenuStrip is then given a new, empty
        ' MenuStrip in place of menuBar.
        Me.Controls.Add(menuBar)
        MainMenuStrip = menuBar
        MainMenuStrip = New MenuStrip
    End Sub
    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the shared CloseAll flag before closing. Form_Closed reads that flag to decide whether
    ''' to release the child forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SaveChangedData(Me, atd, False) 'save changed data for this chart/form

    End Sub
    ''' <summary>
    ''' Exports the primary chart group's series into a new, unsaved FpSpread and writes it as an
    ''' Excel file. The default name is built from the current time, for example
    ''' data_20240102030405.xls. A False return from SaveExcel shows a message, and nothing is
    ''' written when the dialog is cancelled.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim sp As New FpSpread
            Dim SaveDlg As New SaveFileDialog
            SaveDlg.DefaultExt = "xml"
            SaveDlg.CheckFileExists = False
            SaveDlg.InitialDirectory = UI.GetFileSaveLocation
            SaveDlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            SaveDlg.Title = MultiLang.Translate("Save Data")

            SaveDlg.FileName = "data_" & Format$(Now, "yyyyMMddHHmmss") & ".xls"

            If SaveDlg.ShowDialog = DialogResult.OK Then
                ' The chosen folder is remembered before the export, so it becomes the next
                ' default even if the save then fails.
                UI.UpdateDefaultSaveLocation(SaveDlg.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, sp, chart.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If Not sp.SaveExcel(SaveDlg.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim graphName As String = Me.Text
            ' When the title holds exactly one "|", only the trimmed text after it names the
            ' image. For example, "Pump A | Instant Power" becomes "Instant Power"; a title with
            ' no "|" or with several is used whole.
            Dim headerParts() As String = graphName.Split("|"c)
            If headerParts.Length = 2 Then
                graphName = headerParts(1).Trim
            End If
            _chartingRef.saveChartToFileDialog(Me.chart, graphName)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
        End Try
    End Sub
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Clearing the dataset first keeps rows from an earlier print from piling up. The fill order
    ''' matters: UpdateGraphInfo writes into row 0 of GraphInfo, which AddGraphInfo has only just
    ''' added.
    ''' </summary>
    Private Sub print(IsPreview As Boolean)
        Me.atd.power.Instant.dsChartXML.Clear()
        Me.AddChartInfo() 'Add chart information 'Changed 2011/11/10
        Me.AddReportInfo() 'Add report information
        Me.AddGraphInfo() 'Add Graph information
        Me.UpdateGraphInfo() 'Update the graph information

        ' The report gets prepared copies of the main chart, the legend chart and the nameplate
        ' grid, not the live controls.
        Dim ch As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim chInstantPower As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(Me.ChartLegend)
        Dim grdNP As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Report.showInstantPowerReport(ch, chInstantPower, grdNP, Me.atd.power.Instant.dsChartXML, IsPreview)
    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Fills a message with the asset and test identity from atd and hands it by name to the
    ''' Messaging component's methodInterface. Any error is shown through Debug.DisplayError and not
    ''' rethrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim msg As New composeDiagnosticMsg
        Dim msgAppRef
        Try
            msgAppRef = UI.getComponentRef("Messaging") 'Changed 2011/8/5
            'Object for msg is passed ByRef, but it should be returned with some values

            msg.AssetOrgSite = atd.com.m_AssetOrgSite 'ComposeDataAnalysisMsg takes the asset_org_site in string.
            msg.MsgTypeId = MsgType.DataAnalysis '= 1
            msg.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msg.TestTypeID = CStr(atd.com.m_TestTypeId)
            msg.AssetName = atd.com.m_AssetName
            msg.AssetUUID = atd.com.m_AssetUUID

            msgAppRef.methodInterface("composeDiagnosticMsg", msg)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ' Changed 2009/11/10. Added Latest Readings Data 
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' For technology type 9 the dialog is refused with a "Not Available" box.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Opens a modal corrections dialog tied to this form and its test data, and disposes it
        ' once it closes.
        Dim data = New FormCorrectionsDialog(_refs, Me) With {
            .SetActiveTestData = atd,
            .SetParentForm = Me
        }
        data.setUiRef(UI)
        data.SetAssemblyLocation = assemblyLocation
        data.FormInitialize()
        data.StartPosition = FormStartPosition.CenterParent
        data.ShowDialog(Me)
        data.Dispose()
    End Sub

    ''' <summary>
    ''' Redraws the power display from the corrected data and marks the test data as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Toggles the menu's check mark first, then applies the new state to both charts through the
    ''' charting component. The charts are refreshed so the change shows at once.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Returns the Instant Power Graphs with and without patterns -Changed 2010/10/26 
        Me.changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.Instant.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.Instant.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.changeMenuButtonCheck(ShowMarkersMenu)

        _chartingRef.SetMarkerUse(chart, atd.power.Instant.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.Instant.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub

    ''' <summary>
    ''' Flips the Checked state of the given item.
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


    WriteOnly Property ReturnDialogInput As String
        Set(value As String)
            DialogInputResult = value
        End Set
    End Property

    ''' <summary>
    ''' The clicked item's text names the form to bring to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub
    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    ''' <summary>
    ''' Child forms are released only when Close All started the close. A plain close leaves them
    ''' open.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then FormControlSharedMethods.ReleaseChildren(atd)
    End Sub
    Sub showForm()
        MyBase.Show()
    End Sub
    ''' <summary>
    ''' Must run once before the form is used. Exceptions are rethrown to the caller, and
    ''' isFormInitialize stays False if any step fails.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try
            Me.initMenu()   'create MenuItems for Graph Properties
            Me.AddContextMenus()
            'using default of show all

            Dim series As ChartDataSeriesCollection
            Dim linelegendSeries As ChartDataSeriesCollection
            ' Draws both charts; the next lines then read the primary group's first three series
            ' from each. Fewer than three series would throw here.
            _powerGraphs.InstantPower(chart, ChartLegend, atd)


            series = chart.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList


            cLine_Phase1 = series(0)
            cLine_Phase2 = series(1)
            cLine_Phase3 = series(2)


            linelegendSeries = ChartLegend.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList


            cLinelegend_Phase1 = linelegendSeries(0)
            cLinelegend_Phase2 = linelegendSeries(1)
            cLinelegend_Phase3 = linelegendSeries(2)

            'cboScale is a ComboBox the user can use it to zoom their graph.
            Me.cboScale.Items.Add(MultiLang.Translate("Full"))
            ' The zoom list becomes Full, x 2, x 4, x 8, x 16, because 2 ^ i runs 2, 4, 8, 16 for
            ' i from 1 to 4.
            For i As Integer = 1 To 4
                Me.cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
            Next

            ' Index 2 is "x 4". isFormInitialize is still False, so the change handler skips
            ' ChartZoom and the slider is set up explicitly on the next line.
            Me.cboScale.SelectedIndex = 2 'Default value
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' These come after the series are cached because any CheckedChanged they raise calls
            ' ChgSeriesStatus, which uses the cached series.
            Me.chk1.Checked = True
            Me.chk2.Checked = True
            Me.chk3.Checked = True


            Me.InitializeNamePlateData()    'Changed 2011/5/16
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)
            SetReportTitle(assemblyLocation, atd.power.Instant, atd)
            ' A new, named dataset is created and the charting component builds its tables. print
            ' fills those tables later.
            atd.power.Instant.dsChartXML = New DataSet("InstantPower")
            _chartingRef.CreateChartDataSet(atd.power.Instant.dsChartXML)

            ' From here on, the zoom and scroll handlers act.
            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(gridNamePlate)
            Me.ChartLegend.Header.Text = MultiLang.Translate("Legend")
            Me.FormId = atd.power.Instant.FormID(atd.com.m_TestTypeId)

            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
            Return True

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' Redraws both charts from the current data, for example after corrections. Any exception is
    ''' swallowed, so a failed redraw leaves the previous display in place.
    ''' </summary>
    Public Sub DisplayChanged()   'Changed 2010/05/05         'Added 2010/05/04
        Try

            Dim series As ChartDataSeriesCollection
            Dim linelegendSeries As ChartDataSeriesCollection
            _powerGraphs.InstantPower(chart, ChartLegend, atd)

            ' The series are read again after the redraw, so the checkboxes act on the series now
            ' in the group.
            series = chart.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList

            cLine_Phase1 = series(0)
            cLine_Phase2 = series(1)
            cLine_Phase3 = series(2)


            linelegendSeries = ChartLegend.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList


            cLinelegend_Phase1 = linelegendSeries(0)
            cLinelegend_Phase2 = linelegendSeries(1)
            cLinelegend_Phase3 = linelegendSeries(2)

            ' Reapplies the current checkbox states to the newly drawn series and legend entries.
            Call setLinesToShow()   'Changed 2012/07/17

            ' isFormInitialize is True by now, so if the index actually changes the handler zooms
            ' and stores the scale index. SetSlider below then resets the slider either way.
            Me.cboScale.SelectedIndex = 2 'Default value 'Changed 2012/07/17

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' The probe label is refreshed and written into the chart info already in dsChartXML.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.power.Instant.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each call reads the checkbox's current Checked value, so calling it twice leaves the same
    ''' display state as calling it once.
    ''' </summary>
    Private Sub setLinesToShow()    'Changed 2012/07/17
        Dim chks As CheckBox() = {chk1, chk2, chk3}
        For c As Int16 = 0 To chks.GetUpperBound(0)
            ChgSeriesStatus(chks(c))
            ChgSeriesStatus(chks(c))
        Next
    End Sub
    ''' <summary>
    ''' Builds the nameplate panel from the test's asset summary, keeps its first control as
    ''' gridNamePlate and docks the panel to fill PanelNP.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim pnl As Panel
            pnl = Global.belmemex.util.Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
            gridNamePlate = pnl.Controls(0)
            PanelNP.Controls.Add(pnl)
            pnl.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Zooms the x axis to the chosen factor and saves the index on the test data. It does nothing
    ''' before initialization finishes.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        'This method creates a range where you can move the slider anywhere from zoom + 1k to 1st - range+ 1k
        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.power.Instant.ScaleIndex = sender.SelectedIndex
        End If
    End Sub
    Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        'This is the slider command. 
        If isFormInitialize Then _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart)
    End Sub


    Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhaseOff.Click
        'This command turns off all of the phases.
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhaseOn.Click
        'This command turns on all of the phases.
        PhaseSelection(sender)
    End Sub

    Private Sub chk1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged
        'Call the ChgSeriesStatus to change the status of the series.
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chk2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2.CheckedChanged
        'Call the ChgSeriesStatus to change the status of the series.
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chk3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk3.CheckedChanged
        'Call the ChgSeriesStatus to change the status of the series.
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkTotal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Call the ChgSeriesStatus to change the status of the series.

        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' Any sender whose name contains "off", in any case, clears all three checkboxes; every other
    ''' sender checks them all. Only checkboxes whose value actually changes raise CheckedChanged,
    ''' and with it ChgSeriesStatus.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        'This method toggle the series checkbox. 
        Dim FlagCheck As Boolean = True
        If c.Name.ToLower.Contains("off") Then FlagCheck = False
        chk1.Checked = FlagCheck
        chk2.Checked = FlagCheck
        chk3.Checked = FlagCheck

    End Sub

    ''' <summary>
    ''' Matches the checkbox to its phase by name, then shows or hides that phase's plot series and
    ''' its legend-chart entry together. A checkbox with any other name returns before the buttons
    ''' are updated.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        'This method change the status if the series to show the curve for which series. 
        'The button can show just one seuence if the other is hidden. 
        Dim index As Integer = -1
        Dim actionSeries As Boolean = c.Checked
        Dim res As SeriesDisplayEnum = SeriesDisplayEnum.Hide
        If actionSeries Then res = SeriesDisplayEnum.Show

        Select Case c.Name
            Case "chk1"
                cLine_Phase1.Display = res
                cLinelegend_Phase1.LegendEntry = actionSeries
            Case "chk2"
                cLine_Phase2.Display = res
                cLinelegend_Phase2.LegendEntry = actionSeries
            Case "chk3"
                cLine_Phase3.Display = res
                cLinelegend_Phase3.LegendEntry = actionSeries

            Case Else
                Exit Sub
        End Select
        cmdButtonDisplay(c.Name)
    End Sub
    ''' <summary>
    ''' Adds Val of each checkbox's Checked state. A sum of -3 disables the On button, a sum of 0
    ''' disables the Off button, and any other sum enables both.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)
        'This method change the status of the Toggle buttons. If all of the checkboxes are true the On button is disabled. 
        'If all of the checkboxes are false the Off button is disabled.
        Dim StatVerif As String
        Dim strStatus As Integer

        StatVerif = "On"
        strStatus = Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked)

        If strStatus = -3 Then
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = False
        ElseIf strStatus = 0 Then
            cmdPhaseOff.Enabled = False
            cmdPhaseOn.Enabled = True
        Else
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Adds seven Name/Display_Name/Value rows to ReportInfo. Display names come from the first row
    ''' of the DataAnalysis_Header table of the report's label definitions. Errors are swallowed, so
    ''' a failure partway leaves only the rows added so far.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim newRow As DataRow
            Dim dv As DataTable = atd.power.Instant.dsChartXML.Tables("ReportInfo")
            Dim dsHeader As DataSet = Report.getReportLabelDef

            'Row 1
            newRow = dv.NewRow
            newRow("Name") = "Title"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            'Get the instant power concatenate with the value of name plate report (asset name, location, and test time)
            Dim AssetNameLocationTestTime As String = ReportTitle.Generate(assemblyLocation, atd.power.Instant.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title value takes the form "ShortTitle (AssetName - TestDateTime)".
            newRow("Value") = AssetNameLocationTestTime & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dv.Rows.Add(newRow)

            'Row 2
            newRow = dv.NewRow
            newRow("Name") = "TestName"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            newRow("Value") = ReportTitle.Generate(assemblyLocation, atd.power.Instant.FormID(atd.com.m_TestTypeId), "FullTitle")

            dv.Rows.Add(newRow)

            'Row 3
            newRow = dv.NewRow
            newRow("Name") = "Reporter"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            newRow("Value") = atd.com.m_AgentName
            dv.Rows.Add(newRow)

            'Row 4
            newRow = dv.NewRow
            newRow("Name") = "CreatedDate"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the print date, not the test date.
            newRow("Value") = Format(Now, "MM/dd/yyyy")
            dv.Rows.Add(newRow)

            'Row 5
            newRow = dv.NewRow
            newRow("Name") = "TestDate"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            newRow("Value") = atd.com.m_GMTDisplayTestDateTime
            dv.Rows.Add(newRow)

            'Row 6
            newRow = dv.NewRow
            newRow("Name") = "AssetName"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            newRow("Value") = atd.com.m_AssetName
            dv.Rows.Add(newRow)

            'Row 7
            newRow = dv.NewRow
            newRow("Name") = "AssetLocation"
            newRow("Display_Name") = dsHeader.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            newRow("Value") = atd.com.m_AssetLocation
            dv.Rows.Add(newRow)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the probe setting row and then a health level row. When a health level is set (ID other
    ''' than -1), the row shows the health name in the test's health color. Otherwise the ID itself
    ''' is written, without a color.
    ''' </summary>
    Private Sub AddChartInfo()  'Changed 2011/11/10
        'Adds Probe setting and health level to chart.
        Try

            _chartingRef.AddChartInfo(atd.power.Instant.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
            'Changed 2011/03/24
            If atd.com.m_HealthLevelID <> -1 Then
                _chartingRef.AddChartInfo(atd.power.Instant.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(atd.power.Instant.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the single GraphInfo row for this chart. Its Scale is left empty here and filled in by
    ''' UpdateGraphInfo.
    ''' </summary>
    Private Sub AddGraphInfo()  'Changed 2010/10/26
        Try
            Dim newRow As DataRow
            Dim dv As DataTable = atd.power.Instant.dsChartXML.Tables("GraphInfo")
            Dim dsHeader As DataSet = Report.getReportLabelDef

            'Line 1
            newRow = dv.NewRow
            newRow("ShowGraph") = "True"
            newRow("Name") = "Instantaneous Power"
            newRow("Type") = "XYPlot"
            newRow("Displayed_Data") = ""
            newRow("Scale_Display_Name") = dsHeader.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            newRow("Scale") = ""
            dv.Rows.Add(newRow)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub UpdateGraphInfo()
        Try
            Dim dv As DataTable = atd.power.Instant.dsChartXML.Tables("GraphInfo")
            ' Index 0 is "Full", which is written as an empty scale. Any other index writes the
            ' selected text, for example "x 4".
            If cboScale.SelectedIndex = 0 Then
                dv.Rows(0)("Scale") = ""
            Else
                dv.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The two items' Checked flags record which layout is active. They start as Show All, matching
    ''' the panels being visible.
    ''' </summary>
    Public Sub AddContextMenus()
        Try

            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only") '"Show Graph Only"
            ctxtMenuShowGraphOnly.Checked = False 'Use to store the previous size of the panel bottom

            ctxtMenuShowAll.Text = MultiLang.Translate("Show All") '"Show All"
            ctxtMenuShowAll.Checked = True 'Use to store the previous visibility of the panel bottom

            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing if already in Show All, so the form is never enlarged twice. It shows the
    ''' panels again and grows the form by their sizes, reversing MenuShowGraphOnly.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Exit Sub

        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width += PanelRight.Width
        Me.Height += PanelTop.Height + PanelBottom.Height

    End Sub
    ''' <summary>
    ''' Hides the top, bottom and right panels and shrinks the form by their sizes. For example, a
    ''' 200-wide right panel and 50- and 150-high top and bottom panels take 200 off both the width
    ''' and the height.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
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
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles chart.MouseMove

        ' A left-button drag starts a chart drag-and-drop when Ctrl is held or the pointer is
        ' inside the plot area. The drag carries this form's ID and the current zoom index.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys = Keys.Control) Or chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.ChartArea Then
                FormControlSharedMethods.PerformChartDoDragDrop(atd, Me.chart, atd.power.Instant.FormID(atd.com.m_TestTypeId), atd.power.Instant.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wraps the test data in SavePowerData for the base class's SaveTest and always reports True.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function

    Private Sub FormInstantPower_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Ordinary resizes within the same window state return here. Only a change of state is
        ' handled below.
        If Me.WindowState = LastWindowState Then Exit Sub
        If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
            If chart IsNot Nothing Then
                prevXMajor = chart.ChartArea.AxisX.UnitMajor
                prevXMinor = chart.ChartArea.AxisX.UnitMinor
                prevYMajor = chart.ChartArea.AxisY.UnitMajor
                prevYMinor = chart.ChartArea.AxisY.UnitMinor
                prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
            End If
        End If
        If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
            If chart IsNot Nothing Then
                chart.ChartArea.AxisX.UnitMajor = prevXMajor
                chart.ChartArea.AxisX.UnitMinor = prevXMinor
                chart.ChartArea.AxisY.UnitMajor = prevYMajor
                chart.ChartArea.AxisY.UnitMinor = prevYMinor
                chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
                ' After the saved units are written back, the axes return to automatic major,
                ' minor and origin.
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
        LastWindowState = Me.WindowState
    End Sub
End Class
