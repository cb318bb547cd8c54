Imports System.ComponentModel
Imports ZenroLin
Imports belmemex.util

''' <summary>
''' Every handler reads and writes the shared active test data in atd. The host can close, show and
''' save this form through IFormStackable and ISaveTestData without knowing its concrete type.
''' </summary>
Public Class PowerTimeDomainForm
  Inherits ClsFormControlUtil
  Implements ZenroLin.Simplified.IFormStackable, ISaveTestData
#Region "Public Declarations"
  ''' <summary>
  ''' Stays False until FormInitialize finishes. The scale combo and scrollbar handlers check it, so
  ''' events raised while the form is being set up do not zoom or scroll the chart.
  ''' </summary>
  Public isFormInitialize As Boolean
#End Region

#Region "Private Declarations"
  ''' <summary>
  ''' Pdo, Report and _chartingRef are declared without a type, so they are Objects. Calls on them
  ''' are late-bound and resolved at run time, and a wrong member name fails only when that line
  ''' executes.
  ''' </summary>
  Private Pdo
  Private Report
  Private _chartingRef
  Private _refs As ReferenceObjects

  ''' <summary>
  ''' Fills chart and ChartLegend with the time-domain series for atd. Each call rebuilds the series
  ''' lists that the cached references below are taken from.
  ''' </summary>
  Private _powerGraphs As PowerGraphs

  Friend assemblyLocation As String
  Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

  ''' <summary>
  ''' Cached main-chart series. I1 to I3 are items 0 to 2 of the primary group, and V1 to V13 are
  ''' items 0 to 5 of the secondary group. ChgSeriesStatus dereferences them, so they must be
  ''' reassigned whenever PowerGraphs rebuilds the chart.
  ''' </summary>
  Private cLine_I1 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_I2 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_I3 As C1.Win.C1Chart.ChartDataSeries

  Private cLine_V1 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_V2 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_V3 As C1.Win.C1Chart.ChartDataSeries

  Private cLine_V12 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_V23 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_V13 As C1.Win.C1Chart.ChartDataSeries

  ''' <summary>
  ''' Legend-chart counterparts of the series above, at the same group indexes. For these,
  ''' ChgSeriesStatus toggles only LegendEntry, not Display.
  ''' </summary>
  Private cLineLegend_I1 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_I2 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_I3 As C1.Win.C1Chart.ChartDataSeries

  Private cLineLegend_V1 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_V2 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_V3 As C1.Win.C1Chart.ChartDataSeries

  Private cLineLegend_V12 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_V23 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegend_V13 As C1.Win.C1Chart.ChartDataSeries

#End Region

  ''' <summary>
  ''' Resize state for the bottom panel. PanelBottomVScrollOn is 2 until FormInitialize sets it to
  ''' 0, so neither branch in CheckpanelbottomSize fires before then. It is 1 once the panel has
  ''' been grown by 18 pixels for a scrollbar. The Changing flags stop the resize handler from
  ''' re-entering while the code changes the height itself.
  ''' </summary>
  Private ChangingPanelRightSize As Boolean = False
  Private PanelRightVScrollOn As Byte = 2
  Private ChangingPanelBottomSize As Boolean = False
  Private PanelBottomVScrollOn As Byte = 2


  Public SaveTestDataMenu As ToolStripMenuItem
  Public SaveChangedDataMenu As ToolStripMenuItem
  Dim ShowPatternsMenu As ToolStripMenuItem
  Dim ShowMarkersMenu As ToolStripMenuItem
  Dim menuBar As New MenuStrip
  Public WithEvents ViewMenu As ToolStripMenuItem
  Public WithEvents BaselineMenu As ToolStripMenuItem
  Public WithEvents showGraphMenu As ContextMenu
  Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
  Public WithEvents ctxtMenuShowAll As New MenuItem


#Region " Windows Form Designer generated code "

  ''' <summary>
  ''' atd is assigned before InitializeComponent. PowerGraphs and the charting reference are
  ''' obtained afterwards, and no chart content exists until FormInitialize calls
  ''' PowerGraphs.TimeDomain.
  ''' </summary>
  Public Sub New(ByRef refs As ReferenceObjects,
                 ByRef testData As ZenroLin.belmemex.emax.ActiveTestData)
    MyBase.New(refs)
    _refs = refs
    atd = testData
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    _powerGraphs = New PowerGraphs(_refs)

    _chartingRef = _refs.GetComponentRef("Charting")

  End Sub

#End Region

  ''' <summary>
  ''' Builds the File, Edit, View, Options and Windows menus with captions translated through
  ''' MultiLang. It also binds the shortcuts Ctrl+S, Ctrl+Shift+S, Ctrl+Alt+S, Ctrl+M, Ctrl+X and
  ''' Ctrl+Shift+X.
  ''' </summary>
  Private Sub initMenu()
    Dim rptMenu As ToolStripMenuItem = menuBar.Items.Add("&" + MultiLang.Translate("File"))
    Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
    Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
    SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
    SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)

    Dim saveBitmapAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
    Dim printPreviewMnu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
    Dim printMnu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
    Dim saveExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
    Dim closeItem As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
    Dim closeAll As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

    With rptMenu.DropDownItems
      .Add(SaveTestDataMenu)
      .Add(SaveChangedDataMenu)
      .Add(saveChartDataAsMenu)
      .Add(saveBitmapAsMenu)
      .Add(New ToolStripSeparator())
      .Add(printPreviewMnu)
      .Add(printMnu)
      .Add(New ToolStripSeparator())

      .Add(closeItem)
      .Add(closeAll)
    End With
    ' Called after both save items exist and are held in the public fields, because the helper
    ' receives this form together with atd.
    FormControlSharedMethods.isSaveDataEnabled(Me, atd)

    Dim editMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))

    Dim CreateDiagnosticsMessageMenu As New ToolStripMenuItem(MultiLang.Translate("Create Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
    With editMenu.DropDownItems
      .Add(CreateDiagnosticsMessageMenu)
    End With

    ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))

    FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.TD.FormID(atd.com.m_TestTypeId))

    Dim optionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
    Dim CorrectDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
    With optionsMenu.DropDownItems
      .Add(CorrectDisplayedDataMenu)
    End With
    optionsMenu.DropDownItems.Add(New ToolStripSeparator())
    BaselineMenu = optionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
    ' BaselineMenu is assigned on the line above because CreateSetBaseLineMenu receives only the
    ' form and atd.
    CreateSetBaseLineMenu(Me, atd)

    Dim SetGraphLineStyleMenu As ToolStripMenuItem = optionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
    ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
    ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
    With SetGraphLineStyleMenu
      .DropDownItems.Add(ShowPatternsMenu)
      .DropDownItems.Add(ShowMarkersMenu)
    End With
    menuBar.Items.Add(WindowsMenu)
    AddWindowItemToAll(Me, atd, atd.power.TD.FormID(atd.com.m_TestTypeId))

    ' When the generator added no View items, the View menu and the Windows menu are both hidden.
    If ViewMenu.DropDownItems.Count = 0 Then
      ViewMenu.Visible = False
      WindowsMenu.Visible = False
    End If

    ' The strip is added as a child control and set as MainMenuStrip. MainMenuStrip is then
    ' pointed at a new empty strip, while the populated strip stays on the form as a control.
    Me.Controls.Add(menuBar)
    MainMenuStrip = menuBar

    MainMenuStrip = New MenuStrip()

  End Sub

  Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub closeMenu_Click(sender As Object, e As EventArgs)
    Me.Close()
  End Sub

  Private Sub closeAllMenu_Click(sender As Object, e As EventArgs)
    ' Form_Closed reads this flag and calls ReleaseChildren only when it is set.
    atd.com.CloseAll = True
    Me.Close()
  End Sub

  Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    SaveTestData()
  End Sub

  Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
    SaveChangedData(Me, atd, False)
  End Sub

  Private Sub saveChartDataAsMenu_Click(sender As Object, e As EventArgs)
    Try
      Dim s As New FarPoint.Win.Spread.FpSpread
      Dim saveDlg As New SaveFileDialog
      saveDlg.DefaultExt = "xml"
      saveDlg.CheckFileExists = False
      saveDlg.InitialDirectory = UI.GetFileSaveLocation
      saveDlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
      saveDlg.Title = MultiLang.Translate("Save Data")
      ' The default name is data_ followed by a 14-digit timestamp and .xls, so repeated saves
      ' made in different seconds do not collide.
      saveDlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
      If saveDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        ' The chosen folder is remembered before the export, so the next save dialog opens in the
        ' same place even if the export fails.
        UI.UpdateDefaultSaveLocation(saveDlg.FileName)
        ExportToExcel.SaveChartDataToExcel(atd, Me.Text, s, Me.chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList, 0, 3,
                                           Me.chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList, 0, 6)
        If Not s.SaveExcel(saveDlg.FileName) Then
          MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel?"))
        End If
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)
    Try
      ' If the window title contains exactly one '|', the trimmed text after it becomes the image
      ' name. For example, 'Pump 3 | Time Domain' gives 'Time Domain'. Any other title is used
      ' whole.
      Dim DefaultImageName As String = Me.Text
      Dim splits = DefaultImageName.Split("|"c)
      If splits.Length = 2 Then
        DefaultImageName = splits(1).Trim()
      End If
      ' The header is shown only while the image is written, so the saved file carries the title.
      ' The catch block hides it again so the header never stays visible after an error.
      Me.chart.Header.Text = DefaultImageName
      Me.chart.Header.Visible = True
      'Call the Charting class to save the Chart to the default image location.
      _chartingRef.saveChartToFileDialog(Me.chart, DefaultImageName)
      Me.chart.Header.Visible = False
    Catch ex As Exception
      Me.chart.Header.Visible = False
      Debug.DisplayError(ex, "")
    End Try

  End Sub

  Private Sub printMenu_Click(sender As Object, e As EventArgs)
    print(False)
  End Sub

  Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
    print(True)
  End Sub

  ''' <summary>
  ''' Shared by Print and Print Preview, with IsPreview chosen by the menu item.
  ''' </summary>
  Private Sub print(IsPreview As Boolean)


    'update Graph information table with current value in object before updating Graph Info table
    UpdateGraphInfo()

    ' The two charts, the nameplate grid and the RMS grid are each prepared for printing. They are
    ' passed with the report dataset to the late-bound Report object, which must have been set
    ' through setReportRef.
    Dim PrintChart = PrintingPreparation.PrepareChart(Me.chart)
    Dim PrintChartLegend = PrintingPreparation.PrepareChart(Me.ChartLegend)
    Dim PrintNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
    Dim PrintMetricData = PrintingPreparation.PrepareGrid(Me.gridRMSData, True, False)
    Report.showPowerTimeDomainReport(PrintChart, PrintChartLegend, PrintNamePlate, PrintMetricData, atd.power.TD.dsChartXML, IsPreview)
  End Sub

  Private Sub saveAsExcelMenu_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub

  Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Fills a diagnostic-message request from atd's asset and test fields, with message type 1. It
    ' then hands the request to the Messaging component by method name. Any failure is shown
    ' through Debug.DisplayError rather than thrown.
    Dim composeDiagnostic = New methodInterfaceObjects.composeDiagnosticMsg
    Try
      Dim Messaging = UI.getComponentRef("Messaging")
      With composeDiagnostic
        .AssetOrgSite = atd.com.m_AssetOrgSite
        .MsgTypeId = 1
        .BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
        .TestTypeID = CInt(atd.com.m_TestTypeId)
        .AssetName = atd.com.m_AssetName
        .AssetUUID = atd.com.m_AssetUUID
        Call Messaging.methodInterface("composeDiagnosticMsg", composeDiagnostic)
      End With
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub

  Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' When the active selection's tech_type_id is 9, the corrections dialog is refused with a
    ' message and nothing else happens.
    If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
      MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Sub
    End If

    ' The setters run before FormInitialize so their values are in place when it executes. The
    ' dialog is modal and is disposed as soon as ShowDialog returns.
    Dim CorrectionsDialog As New FormCorrectionsDialog(_refs, Me)
    With CorrectionsDialog
      .SetActiveTestData = atd
      .SetParentForm = Me
      .setUiRef(UI)
      .SetAssemblyLocation = assemblyLocation
      .FormInitialize()
      .StartPosition = FormStartPosition.CenterParent
      .ShowDialog(Me)
      .Dispose()
    End With
  End Sub

  ''' <summary>
  ''' Redraws the power display for atd through DisplayUpdater, then clears atd's saved flag with
  ''' setDataSaved(False).
  ''' </summary>
  Public Sub CorrectDisplayUpdated()
    DisplayUpdater.UpdatePower(atd, 1)
    FormControlSharedMethods.setDataSaved(atd, False)
  End Sub

  ''' <summary>
  ''' Flips the menu check first, then passes the new Checked value to the charting component. The
  ''' calls cover the main chart's primary group (0, 3), its secondary group (0, 6, plus the
  ''' trailing 3) and the legend's primary group (0, 9). Both charts are refreshed so the change
  ''' repaints at once.
  ''' </summary>
  Private Sub ShowPatternsMenu_Click(sender As Object, e As EventArgs)
    changeMenuButtonCheck(ShowPatternsMenu)
    Call _chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
    Call _chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowPatternsMenu.Checked, 3)
    Call _chartingRef.SetPatternUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowPatternsMenu.Checked)
    chart.Refresh()
    ChartLegend.Refresh()
  End Sub

  ''' <summary>
  ''' Same sequence as ShowPatternsMenu_Click, using the marker setting and the same group and range
  ''' arguments.
  ''' </summary>
  Private Sub ShowMarkersMenu_Click(sender As Object, e As EventArgs)
    changeMenuButtonCheck(ShowMarkersMenu)
    Call _chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
    Call _chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowMarkersMenu.Checked, 3)
    Call _chartingRef.SetMarkerUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowMarkersMenu.Checked)
    chart.Refresh()
    ChartLegend.Refresh()
  End Sub

  ''' <summary>
  ''' Inverts the item's Checked state. The Click handlers above read the new value immediately
  ''' afterwards.
  ''' </summary>
  Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
    With menuitem
      If .Checked Then
        .Checked = False
      Else
        .Checked = True
      End If
    End With
  End Sub

  Public WriteOnly Property setLocation() As String
    Set(ByVal Value As String)
      assemblyLocation = Value
    End Set
  End Property

  Public Sub setpdoRef(ByRef pdo As Object)
    Me.Pdo = pdo
  End Sub

  Public WriteOnly Property setReportRef()
    Set(ByVal Value)
      Report = Value
    End Set
  End Property

  ''' <summary>
  ''' Exposes atd directly, so a value set here is what every handler in the form uses from then on.
  ''' </summary>
  Public Overloads Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
    Get
      Return Me.atd
    End Get
    Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
      atd = Value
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

  ''' <summary>
  ''' Records this form as the selected form by its hash code and sets the active selection group to
  ''' Emax.name.
  ''' </summary>
  Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
    ' The selected form is this one, by its hash code (the colour change marks the active form).
    UI.openFormData.selectedForm = Me.GetHashCode()
    UI.activeFormSelectionGroup = Emax.name
  End Sub

  Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
    ' sender is used late-bound. Its Text is taken as the target name passed to SendFormToFront.
    Dim target As String = sender.text
    SendFormToFront(atd, target)
  End Sub

  Public Sub formControlMenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
  End Sub

  ''' <summary>
  ''' Children are released only when Close All set atd.com.CloseAll. A plain Close leaves them
  ''' open.
  ''' </summary>
  Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    If atd.com.CloseAll Then
      FormControlSharedMethods.ReleaseChildren(atd)
    End If
  End Sub

  Public Sub showForm()
    MyBase.Show()
  End Sub

  ''' <summary>
  ''' Order matters here. The charts are built first, then series references are cached, then the
  ''' checkboxes are set (their events use those references), then the scale and RMS grid are set,
  ''' then the report dataset is created and filled. Any exception is shown and then rethrown to the
  ''' caller.
  ''' </summary>
  Public Function FormInitialize() As Boolean
    Try
      InitgridRMSData()
      'create sets Of pointers to the charting components of the form
      With Me.gridRMSData
        Call Spreads.defaultGridSetup(gridRMSData, FarPoint.Win.Spread.OperationMode.ReadOnly)
      End With
      'Use the PowerGraphs class to create the chart objects
      Call _powerGraphs.TimeDomain(Me.chart, Me.ChartLegend, atd)

      With Me.chart
        'add reference to line 1 on chart
        cLine_I1 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
        cLine_I2 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)
        cLine_I3 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(2)

        cLine_V1 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)
        cLine_V2 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(1)
        cLine_V3 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(2)

        cLine_V12 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(3)
        cLine_V23 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(4)
        cLine_V13 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(5)
      End With
      With Me.ChartLegend
        'add reference to line 1 on the chart legend
        cLineLegend_I1 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
        cLineLegend_I2 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)
        cLineLegend_I3 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(2)

        cLineLegend_V1 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)
        cLineLegend_V2 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(1)
        cLineLegend_V3 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(2)

        cLineLegend_V12 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(3)
        cLineLegend_V23 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(4)

        cLineLegend_V13 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(5)
      End With

      'Initlize the Data in the NamePlate grid            
      InitializeNamePlateData()

      chkI1.Checked = True
      chkI2.Checked = True
      chkI3.Checked = True

      chkV1.Checked = True
      chkV2.Checked = True
      chkV3.Checked = True

      chkV12.Checked = True
      chkV23.Checked = True
      chkV13.Checked = True


      chkV12.Checked = False
      chkV23.Checked = False
      chkV13.Checked = False

      'Initialize the ComboBox for the Scale
      cboScale.Items.Add(MultiLang.Translate("Full"))
      For I As Integer = 1 To 7
        cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, I)))
      Next I
      ' Setting index 0 raises SelectedIndexChanged, but isFormInitialize is still False, so
      ' ChartZoom is skipped. SetSlider then configures the axis and scrollbar explicitly.
      cboScale.SelectedIndex = 0
      Call _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)


      'Initialize the Grid which displays the Metric RMS Value
      InitgridRMSData()

      ' Switching from 2 to 0 turns on the bottom-panel scrollbar logic in CheckpanelbottomSize
      ' from now on.
      PanelRightVScrollOn = 0
      PanelBottomVScrollOn = 0

      'Display the probe setting
      lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)


      ' A new dataset replaces any earlier one. CreateChartDataSet must run before the three Add
      ' methods, because they look up the ReportInfo and GraphInfo tables by name.
      atd.power.TD.dsChartXML = New DataSet("powerSpectrum")
      'Create the dataset which will be used by chart report
      Call _chartingRef.CreateChartDataSet(atd.power.TD.dsChartXML)
      AddReportInfo()
      AddChartInfo()
      AddGraphInfo()

      ' Set only after the charts, grid and dataset are ready. From this point the scale and
      ' scroll handlers act on user input.
      isFormInitialize = True

      'Localize the prompt on the form
      Call MultiLang.TranslateSpreadSheet(gridRMSData)
      ChartLegend.Header.Text = MultiLang.Translate("Legend")
      FormId = atd.power.TD.FormID(atd.com.m_TestTypeId)
      ' The form starts in graph-only mode: the bottom panel is hidden and the form shrinks by the
      ' panel's height. MenuShowGraphOnly does nothing if its item is already checked.
      MenuShowGraphOnly()
      Return True
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw ex
    End Try

  End Function

  ''' <summary>
  ''' Called after atd changes. It rebuilds both charts, refetches all eighteen series references,
  ''' reapplies the checkbox state, resets the zoom to Full and refreshes the RMS grid and probe
  ''' label. Any exception is swallowed, leaving whatever was already done in place.
  ''' </summary>
  Public Sub DisplayChanged()
    Try
      'Use the PowerGraphs class to create the chart objects
      Call _powerGraphs.TimeDomain(Me.chart, Me.ChartLegend, atd)
      'add reference to line 1 on PanelRight chart
      With chart
        cLine_I1 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
        cLine_I2 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)
        cLine_I3 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(2)

        cLine_V1 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)
        cLine_V2 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(1)
        cLine_V3 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(2)

        cLine_V12 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(3)
        cLine_V23 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(4)
        cLine_V13 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(5)
      End With
      With Me.ChartLegend
        'add reference to line 1 on chart legend
        cLineLegend_I1 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
        cLineLegend_I2 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)
        cLineLegend_I3 = .ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList(2)

        cLineLegend_V1 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)
        cLineLegend_V2 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(1)
        cLineLegend_V3 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(2)

        cLineLegend_V12 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(3)
        cLineLegend_V23 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(4)
        cLineLegend_V13 = .ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList(5)
      End With
      'set up for setLine to Show          
      setLinesToShow()
      ' Because isFormInitialize is True here, changing the index to 0 also runs ChartZoom and
      ' stores ScaleIndex 0 in atd. SetSlider then resets the scrollbar for the full view.
      cboScale.SelectedIndex = 0
      Call _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
      InitgridRMSData()
      'Display the probe setting
      lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
      ' Updates the probe entry in the existing report dataset instead of adding a second one.
      Call _chartingRef.EditChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Visits all nine boxes, I1 to V3, then V12, V13, V23. ChgSeriesStatus reads Checked without
  ''' changing it, so each series ends up matching its box, and the second call applies the same
  ''' state again.
  ''' </summary>
  Private Sub setLinesToShow()

    Dim checkboxes() As CheckBox = {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
    Dim i As Short

    For i = 0 To checkboxes.GetUpperBound(0)
      ChgSeriesStatus(checkboxes(i))
      ChgSeriesStatus(checkboxes(i))
    Next

  End Sub

  Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
    ' The new zoom index is also stored in atd.power.TD.ScaleIndex. Changes raised before
    ' initialisation are ignored.
    If isFormInitialize Then
      Call _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
      atd.power.TD.ScaleIndex = sender.SelectedIndex
    End If
  End Sub

  ''' <summary>
  ''' Pans the zoomed X axis to the scrollbar position once the form is initialised.
  ''' </summary>
  Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
    If isFormInitialize Then
      Call _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart)
    End If
  End Sub

  ''' <summary>
  ''' All twelve toggle buttons share PhaseSelection. The button's Name decides both the group and
  ''' whether the boxes turn on or off.
  ''' </summary>
  Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOff.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdToggleIOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOn.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdToggleVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOff.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdToggleVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOn.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdToggleVVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVVOff.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdToggleVVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVVOn.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1Off.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1On.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2Off.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2On.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase3Off.Click
    PhaseSelection(sender)
  End Sub

  Private Sub cmdTogglePhase3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase3On.Click
    PhaseSelection(sender)
  End Sub

  ''' <summary>
  ''' Each checkbox routes to ChgSeriesStatus. Programmatic Checked changes from PhaseSelection and
  ''' FormInitialize arrive here too.
  ''' </summary>
  Private Sub chkI3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI3.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkI1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkI2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI2.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV1.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV2.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV3.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV12.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV23.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  Private Sub chkV13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV13.CheckedChanged
    ChgSeriesStatus(sender)
  End Sub

  ''' <summary>
  ''' Any button name containing "off", in any case, turns boxes off, and all others turn them on.
  ''' The Select sets one group of three: all I, all V1 to V3, all V12/V23/V13, or one phase. Phase
  ''' 1 is I1, V1 and V12; phase 2 is I2, V2 and V23; phase 3 is I3, V3 and V13. Each real change
  ''' raises CheckedChanged, which updates the chart. An unknown name leaves every box unchanged.
  ''' </summary>
  Private Sub PhaseSelection(ByVal c As System.Windows.Forms.Control)

    Dim status As Boolean = True

    If c.Name.ToLower.Contains("off") Then
      status = False
    End If

    Select Case c.Name
      Case "cmdToggleIOff", "cmdToggleIOn"
        chkI1.Checked = status
        chkI2.Checked = status
        chkI3.Checked = status
      Case "cmdToggleVOff", "cmdToggleVOn"
        chkV1.Checked = status
        chkV2.Checked = status
        chkV3.Checked = status
      Case "cmdToggleVVOff", "cmdToggleVVOn"
        chkV12.Checked = status
        chkV23.Checked = status
        chkV13.Checked = status
      Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
        chkI1.Checked = status
        chkV1.Checked = status
        chkV12.Checked = status
      Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
        chkI2.Checked = status
        chkV2.Checked = status
        chkV23.Checked = status
      Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
        chkI3.Checked = status
        chkV3.Checked = status
        chkV13.Checked = status
      Case Else : Exit Sub
    End Select

  End Sub

  ''' <summary>
  ''' Maps the checkbox name to its main and legend series. It shows or hides the main series,
  ''' includes or removes the legend entry to match Checked, then recomputes the button states.
  ''' Unknown names exit before touching any series.
  ''' </summary>
  Private Sub ChgSeriesStatus(ByVal c As System.Windows.Forms.CheckBox)
    Dim cLineLegend As C1.Win.C1Chart.ChartDataSeries = Nothing
    Dim cLine As C1.Win.C1Chart.ChartDataSeries = Nothing

    Select Case c.Name
      Case "chkI1"
        cLine = cLine_I1
        cLineLegend = cLineLegend_I1
      Case "chkI2"
        cLine = cLine_I2
        cLineLegend = cLineLegend_I2
      Case "chkI3"
        cLine = cLine_I3
        cLineLegend = cLineLegend_I3
      Case "chkV1"
        cLine = cLine_V1
        cLineLegend = cLineLegend_V1
      Case "chkV2"
        cLine = cLine_V2
        cLineLegend = cLineLegend_V2
      Case "chkV3"
        cLine = cLine_V3
        cLineLegend = cLineLegend_V3
      Case "chkV12"
        cLine = cLine_V12
        cLineLegend = cLineLegend_V12
      Case "chkV23"
        cLine = cLine_V23
        cLineLegend = cLineLegend_V23
      Case "chkV13"
        cLine = cLine_V13
        cLineLegend = cLineLegend_V13
      Case Else : Exit Sub
    End Select

    Dim checked As Boolean = c.Checked
    Dim display As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hidden

    If checked Then
      display = C1.Win.C1Chart.SeriesDisplayEnum.Shown
    End If

    cLine.Display = display
    cLineLegend.LegendEntry = checked
    cmdButtonDisplay(c.Name)
  End Sub

  ''' <summary>
  ''' Makes up to three passes for the changed box. The first updates its type group's On/Off
  ''' buttons, the second its phase group's buttons, and the third re-centres the secondary Y axis
  ''' for the names listed there.
  ''' </summary>
  Private Sub cmdButtonDisplay(ByVal name As String)
    Dim total As Integer

    Select Case name
      Case "chkI1", "chkI2", "chkI3"
        ' Val turns a checked box into -1, as the -3 test relies on. All three checked gives -3,
        ' so only Off is enabled. None checked gives 0, so only On is enabled. Anything between,
        ' such as -2, enables both.
        total = Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked)
        If total = -3 Then 'all are checked
          cmdToggleIOff.Enabled = True
          cmdToggleIOn.Enabled = False
        ElseIf total = 0 Then 'all are unchecked
          cmdToggleIOff.Enabled = False
          cmdToggleIOn.Enabled = True
        Else 'some are checked
          cmdToggleIOff.Enabled = True
          cmdToggleIOn.Enabled = True
        End If
      Case "chkV1", "chkV2", "chkV3"
        total = Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked)
        If total = -3 Then
          cmdToggleVOff.Enabled = True
          cmdToggleVOn.Enabled = False
        ElseIf total = 0 Then
          cmdToggleVOff.Enabled = False
          cmdToggleVOn.Enabled = True
        Else
          cmdToggleVOff.Enabled = True
          cmdToggleVOn.Enabled = True
        End If
      Case "chkV12", "chkV23", "chkV13"
        total = Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked)
        If total = -3 Then
          cmdToggleVVOff.Enabled = True
          cmdToggleVVOn.Enabled = False
        ElseIf total = 0 Then
          cmdToggleVVOff.Enabled = False
          cmdToggleVVOn.Enabled = True
        Else
          cmdToggleVVOff.Enabled = True
          cmdToggleVVOn.Enabled = True
        End If
    End Select

    Select Case name
      Case "chkI1", "chkV1", "chkV12"
        ' Same three-box count, this time across one phase. For example, I1 checked with V1 and
        ' V12 unchecked gives -1, so both phase 1 buttons are enabled.
        total = Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked)
        If total = -3 Then
          cmdTogglePhase1Off.Enabled = True
          cmdTogglePhase1On.Enabled = False
        ElseIf total = 0 Then
          cmdTogglePhase1Off.Enabled = False
          cmdTogglePhase1On.Enabled = True
        Else
          cmdTogglePhase1Off.Enabled = True
          cmdTogglePhase1On.Enabled = True
        End If
      Case "chkI2", "chkV2", "chkV23"
        total = Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked)
        If total = -3 Then
          cmdTogglePhase2Off.Enabled = True
          cmdTogglePhase2On.Enabled = False
        ElseIf total = 0 Then
          cmdTogglePhase2Off.Enabled = False
          cmdTogglePhase2On.Enabled = True
        Else
          cmdTogglePhase2Off.Enabled = True
          cmdTogglePhase2On.Enabled = True
        End If
      Case "chkI3", "chkV3", "chkV13"
        total = Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked)
        If total = -3 Then
          cmdTogglePhase3Off.Enabled = True
          cmdTogglePhase3On.Enabled = False
        ElseIf total = 0 Then
          cmdTogglePhase3Off.Enabled = False
          cmdTogglePhase3On.Enabled = True
        Else
          cmdTogglePhase3Off.Enabled = True
          cmdTogglePhase3On.Enabled = True
        End If
    End Select

    Select Case name
      Case "chkV1", "chkV12", "chkI2", "chkV2", "chkV23", "chkI3", "chkV3", "chkV13"
        ' Recomputes the Y range over the secondary group's currently shown series. AxisY2 is
        ' re-centred only when some shown series gives a non-zero bound.
        Dim cd = chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData
        Dim max As Single
        Dim min As Single
        GetMinMaxY(cd, max, min)
        If Not (min = 0 And max = 0) Then
          Call _chartingRef.CenterAxisOnZero(chart.ChartArea.AxisY2, max, min)
        End If
      Case Else
    End Select

  End Sub

  ''' <summary>
  ''' Assumes the group has at least six series, at indexes 0 to 5. Hidden series are skipped, and
  ''' when none are shown both outputs stay 0, which the caller treats as "leave the axis alone".
  ''' </summary>
  Private Sub GetMinMaxY(ByRef cd As C1.Win.C1Chart.ChartData, ByRef max As Single, ByRef min As Single)
    min = 0
    max = 0
    Dim I As Short

    For I = 0 To 5
      With cd.SeriesList(I)
        If .Display = C1.Win.C1Chart.SeriesDisplayEnum.Shown Then
          'set the max
          If max = 0 Then
            max = .MaxY
          ElseIf max < .MaxY Then
            max = .MaxY
          End If
          'set the min
          If min = 0 Then
            min = .MinY
          ElseIf min > .MinY Then
            min = .MinY
          End If
        End If
      End With
    Next I
  End Sub

  Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub


  Private Sub InitializeNamePlateData()
    'Initlize namePlate grid of information


  End Sub
  ''' <summary>
  ''' Fills column 1, rows 1 to 9, with the three I, three V line-to-neutral and three V
  ''' line-to-line totals, each indexed by atd.com.vType. The "#.00" format gives two decimals with
  ''' no leading zero, so 230.5 shows as "230.50" and 0.5 as ".50".
  ''' </summary>
  Private Sub InitgridRMSData()
    Dim gsheet1 = gridRMSData.ActiveSheet
    gsheet1.Cells(1, 1).Text = Format(atd.power.TD.m_CurrentTotRMS1(atd.com.vType), "#.00")
    gsheet1.Cells(2, 1).Text = Format(atd.power.TD.m_CurrentTotRMS2(atd.com.vType), "#.00")
    gsheet1.Cells(3, 1).Text = Format(atd.power.TD.m_CurrentTotRMS3(atd.com.vType), "#.00")

    gsheet1.Cells(4, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS1(atd.com.vType), "#.00")
    gsheet1.Cells(5, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS2(atd.com.vType), "#.00")
    gsheet1.Cells(6, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS3(atd.com.vType), "#.00")

    gsheet1.Cells(7, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS1(atd.com.vType), "#.00")
    gsheet1.Cells(8, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS2(atd.com.vType), "#.00")
    gsheet1.Cells(9, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS3(atd.com.vType), "#.00")
  End Sub

  Private Sub PanelRight_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If ChangingPanelRightSize Then
      Exit Sub
    End If

  End Sub

  Private Sub PanelBottom_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelBottom.Resize
    ' When the code itself is changing the panel's height, this resize is ignored so
    ' CheckpanelbottomSize does not recurse.
    If ChangingPanelBottomSize Then
      Exit Sub
    End If
    CheckpanelbottomSize()

  End Sub


  ''' <summary>
  ''' Compares the summed widths of the panel's child controls with the usable width, which is the
  ''' panel width minus the left and right DockPadding, minus 1. If the children overflow, it turns
  ''' on AutoScroll and adds 18 pixels of height for the scrollbar. Once they fit again, it turns
  ''' AutoScroll off and removes those 18 pixels.
  ''' </summary>
  Private Sub CheckpanelbottomSize()
    Dim RightMax As Integer
    Dim I As Integer
    Dim RightValue As Integer
    Dim Count As Integer
    Dim NewVal As Integer

    Try
      RightMax = 0
      RightValue = 0
      Count = PanelBottom.Controls.Count
      For I = 0 To Count - 1
        RightValue = RightValue + PanelBottom.Controls(I).Width
      Next
      RightMax = PanelBottom.Width - PanelBottom.DockPadding.Left - PanelBottom.DockPadding.Right - 1
      ' For example, a panel 500 wide with padding 4 and 4 gives RightMax 491. Children 300 and
      ' 250 wide sum to 550, and 490 < 550 with the flag at 0, so the panel grows by 18 and the
      ' flag becomes 1. The flag check stops the 18 pixels from being added twice.
      If RightMax - 1 < RightValue And PanelBottomVScrollOn = 0 Then
        PanelBottomVScrollOn = 1
        NewVal = PanelBottom.Height + 18
        PanelBottom.AutoScroll = True
        ChangingPanelBottomSize = True
      ElseIf RightMax > RightValue And PanelBottomVScrollOn = 1 Then
        PanelBottomVScrollOn = 0
        NewVal = PanelBottom.Height - 18
        PanelBottom.AutoScroll = False
        ChangingPanelBottomSize = True
      End If
      ' ChangingPanelBottomSize is raised before the Height assignment, so the Resize event that
      ' assignment triggers returns immediately. It is lowered afterwards.
      If ChangingPanelBottomSize Then
        PanelBottom.Height = NewVal
        ChangingPanelBottomSize = False
      End If



    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Adds seven Name/Display_Name/Value rows to the ReportInfo table. Display names come from row 0
  ''' of DataAnalysis_Header in the report label definitions. Any error is swallowed, and rows added
  ''' before the failure remain.
  ''' </summary>
  Private Sub AddReportInfo()
    Dim ReportInfoTable As DataTable
    Dim infoRow As DataRow
    Dim ds As DataSet
    Dim ReportTitleStr As String
    Try
      ReportInfoTable = atd.power.TD.dsChartXML.Tables("ReportInfo")
      ds = Report.getReportLabelDef
      'Add Report Title
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "Title"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Title")
      ReportTitleStr = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "ShortTitle")
      ' The value is the short title followed by the asset name and the display test date/time in
      ' parentheses, joined by " - ".
      infoRow("Value") = ReportTitleStr & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
      ReportInfoTable.Rows.Add(infoRow)
      'Add Report Name
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "TestName"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestName")
      infoRow("Value") = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
      ReportInfoTable.Rows.Add(infoRow)
      'Add Reporter Name
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "Reporter"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Reporter")
      infoRow("Value") = atd.com.m_AgentName
      ReportInfoTable.Rows.Add(infoRow)
      'Add Created Date
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "CreatedDate"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
      ' CreatedDate is the time of form initialisation in MM/dd/yyyy, while TestDate comes from
      ' atd.
      infoRow("Value") = Format(Now, "MM/dd/yyyy")
      ReportInfoTable.Rows.Add(infoRow)
      'Add Test Date
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "TestDate"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestDate")
      infoRow("Value") = atd.com.m_GMTDisplayTestDateTime
      ReportInfoTable.Rows.Add(infoRow)
      'Add AssetName
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "AssetName"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetName")
      infoRow("Value") = atd.com.m_AssetName
      ReportInfoTable.Rows.Add(infoRow)
      'Add Asset Location
      infoRow = ReportInfoTable.NewRow()
      infoRow("Name") = "AssetLocation"
      infoRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
      infoRow("Value") = atd.com.m_AssetLocation
      ReportInfoTable.Rows.Add(infoRow)
    Catch ex As Exception
      'Do not display error
    End Try

  End Sub

  Private Sub AddChartInfo()
    Try
      ' Adds the probe setting label and value to the report dataset. DisplayChanged later edits
      ' this same entry through EditChartInfo.
      _chartingRef.AddChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
    Catch ex As Exception
      'Do not display error
    End Try

  End Sub

  ''' <summary>
  ''' Adds a single GraphInfo row with the Scale column left empty. UpdateGraphInfo later writes to
  ''' Rows(0), so it depends on this row being the first in the table.
  ''' </summary>
  Private Sub AddGraphInfo()
    Dim GraphInfoTable As DataTable
    Dim infoRow As DataRow
    Dim ds As DataSet

    Try
      GraphInfoTable = atd.power.TD.dsChartXML.Tables("GraphInfo")
      ds = Report.getReportLabelDef
      'Add Graph Title
      infoRow = GraphInfoTable.NewRow()
      infoRow("ShowGraph") = "True"
      infoRow("Name") = MultiLang.Translate("Voltage and Current FFT")
      infoRow("Type") = "XYPlot"
      infoRow("Displayed_Data") = ""
      infoRow("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
      infoRow("Scale") = ""
      GraphInfoTable.Rows.Add(infoRow)

    Catch ex As Exception
      'Do not display error
    End Try

  End Sub

  Private Sub UpdateGraphInfo()
    Dim GraphInfoTable As DataTable

    Try
      GraphInfoTable = atd.power.TD.dsChartXML.Tables("GraphInfo")
      ' Before printing, the Full view writes an empty Scale. Any zoom writes the combo text, for
      ' example "x 8" at index 3.
      If cboScale.SelectedIndex = 0 Then
        GraphInfoTable.Rows(0)("Scale") = ""
      Else
        GraphInfoTable.Rows(0)("Scale") = cboScale.SelectedItem
      End If

    Catch ex As Exception
      'Do not display error
    End Try

  End Sub


  ''' <summary>
  ''' Builds the two-item context menu with Show All checked. Assigning the WithEvents field
  ''' attaches the Popup handler to the new menu.
  ''' </summary>
  Public Sub AddContextMenus()
    Try
      '*******Create Context Menus**************************
      ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
      ctxtMenuShowGraphOnly.Checked = False
      ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
      ctxtMenuShowAll.Checked = True

      showGraphMenu = New ContextMenu()
      showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
      showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

      Me.ContextMenu = showGraphMenu
      '************************************************
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  Public Overrides Sub MenuShowAll()
    ' Does nothing when the form already shows everything, so the form never grows twice by the
    ' panel height.
    If ctxtMenuShowAll.Checked = True Then
      Exit Sub
    End If
    PanelBottom.Visible = True
    ctxtMenuShowGraphOnly.Checked = False
    ctxtMenuShowAll.Checked = True

    Me.Width = Me.Width
    ' Reverses MenuShowGraphOnly: the form grows by exactly the height of the bottom panel it hid.
    Me.Height = Me.Height + PanelBottom.Height
  End Sub

  Public Overrides Sub MenuShowGraphOnly()
    ' Does nothing when already in graph-only mode, so the form never shrinks twice.
    If ctxtMenuShowGraphOnly.Checked = True Then
      Exit Sub
    End If

    PanelBottom.Visible = False
    ctxtMenuShowGraphOnly.Checked = True
    ctxtMenuShowAll.Checked = False

    Me.Width = Me.Width
    ' The form shrinks by the hidden panel's height, so the chart area keeps its size.
    Me.Height = Me.Height - PanelBottom.Height
  End Sub

  Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
    MenuShowAll()
  End Sub

  Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
    MenuShowGraphOnly()
  End Sub

  Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
    Me.BringToFront()
  End Sub

  Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
    Me.BringToFront()
  End Sub

  Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
    If e.Button = MouseButtons.Left Then
      ' "=" binds tighter than Or. A left-button drag therefore starts when Ctrl alone is held, or
      ' when the pointer is inside the plot area.
      If ModifierKeys = Keys.Control Or (chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea) Then
        ' The same form ID is passed twice, along with the current zoom index, so the drop target
        ' can reproduce the zoom.
        FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Only left and right do anything: they move the marker one step along X on cLine_V1. Up and
  ''' down are accepted and ignored, and any error is swallowed.
  ''' </summary>
  Private Sub MoveCursor(ByVal Direction As String)
    Try
      Select Case Direction.ToLower
        Case "up"
        Case "down"
        Case "left"
          Call _chartingRef.MoveMarkerBy(chart, cLine_V1, atd.power.TD.chGroup_Prm, "X", -1)
        Case "right"
          Call _chartingRef.MoveMarkerBy(chart, cLine_V1, atd.power.TD.chGroup_Prm, "X", 1)
      End Select
    Catch ex As Exception

    End Try
  End Sub

  Private Sub FormPowerTimeDomain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Dim ctlLeft As Keys = MoveCursorLeftKey
    Dim ctlRight As Keys = MoveCursortRightKey

    ' The keys come from MoveCursorLeftKey and MoveCursortRightKey. Matching keys are marked
    ' Handled so no other control processes them.
    If e.KeyCode = ctlRight Or e.KeyCode = ctlLeft Then
      e.Handled = True
      If e.KeyCode = ctlRight Then
        MoveCursor("right")
      ElseIf e.KeyCode = ctlLeft Then
        MoveCursor("left")
      End If
    End If

  End Sub

  Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
    ' Wraps atd in a SavePowerData and passes it to SaveTest. True is returned once SaveTest
    ' returns.
    SaveTest(New SavePowerData(atd))
    Return True
  End Function


  Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
    Me.Close()
  End Sub

  ''' <summary>
  ''' This form does not appear to be able to stack up nor resizing the chart only option
  ''' therefore this show should work the same as calling .Show.
  ''' </summary>
  Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
    ' Explicitly calls the base Show, so the interface's Show behaves like a plain Show.
    MyBase.Show()
  End Sub

End Class
