' Shows a harmonics chart for the active test with nine series: three phase currents, three phase
' voltages and three line-to-line voltages. Alongside it are a legend chart, a nameplate panel,
' per-series check boxes and phase or group toggle buttons. FormInitialize must run after atd and
' assemblyLocation are set. It builds the menus, has PowerGraphs draw both charts, caches the nine
' series of each chart in a fixed order, and applies default visibility, x 4 zoom and linear mode.
' Check boxes and toggle buttons all end in ChgSeriesStatus, which shows or excludes a series,
' replots in the current PlotMode and refreshes which toggle buttons are enabled. Printing
' rebuilds the shared dataset atd.power.vc_Harm.dsChartXML and passes it, with the charts and
' nameplate grid, to the report object.
Imports belmemex.util

Public Class FormVCHarmonics
  Implements ISaveTestData

  ''' <summary>
  ''' False during setup and briefly inside DisplayChanged. While it is False, the scale and scroll
  ''' handlers do nothing and the linear and dB plot routines receive False.
  ''' </summary>
  Public isFormInitialize As Boolean

  ''' <summary>
  ''' Reference bundle from the constructor. It is used for the active selection's tech type, the
  ''' corrections dialog and the condition code control.
  ''' </summary>
  Dim _refs As ReferenceObjects
  Private _powerGraphs As PowerGraphs
  ''' <summary>
  ''' Collaborators typed as Object, so calls on _chartingRef and Report are resolved at run time.
  ''' Report comes from setReportRef and must be assigned before printing, because AddReportInfo and
  ''' AddGraphInfo read its label definitions.
  ''' </summary>
  Dim Pdo, _chartingRef, Report, TestSelection As Object
  Dim DialogInputResult As String
  Private firstAvailableSeries As Short
  Dim selectedPoint As Long

  ''' <summary>
  ''' Set through setLocation. It feeds report-title generation and the corrections dialog, so it
  ''' must be set before FormInitialize and before printing.
  ''' </summary>
  Friend assemblyLocation As String

  ''' <summary>
  ''' First child control of the nameplate panel built in InitializeNamePlateData; print hands it
  ''' through PrepareGrid to the report.
  ''' </summary>
  Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

  ''' <summary>
  ''' Legend chart series, held at the same positions as the main chart series. Only their
  ''' LegendEntry flag is toggled, so a hidden series also drops out of the legend.
  ''' </summary>
  Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V1 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V2 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V3 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V12 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V23 As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegend_V13 As C1.Win.C1Chart.ChartDataSeries

  ''' <summary>
  ''' Main chart series taken from SeriesList positions 0 to 8 in the order I1, I2, I3, V1, V2, V3,
  ''' V12, V23, V13. They must be fetched again whenever the chart is rebuilt, because
  ''' ChgSeriesStatus reaches the series only through these fields.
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
  ''' Display mode, 0 until the first mode selection and then LinearPlot or dBPlot. Every series
  ''' change passes it to ReplotHarmonicsChart, and UpdateGraphInfo reads it for the report.
  ''' </summary>
  Private PlotMode As Integer
  Private Const LinearPlot As Short = 1
  Private Const dBPlot As Short = 2

  Public SaveTestDataMenu As ToolStripMenuItem
  Public SaveChangedDataMenu As ToolStripMenuItem
  Private ShowPatternsMenu As ToolStripMenuItem
  Private ShowMarkersMenu As ToolStripMenuItem
  Private HarmonicsMenu As ToolStripMenuItem
  Private rawDataButton As ToolStripMenuItem
  Private menuBar As New MenuStrip()
  Public WithEvents ViewMenu As ToolStripMenuItem
  Public WithEvents BaselineMenu As ToolStripMenuItem
  Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
  Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
  Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

  ''' <summary>
  ''' The base constructor runs before InitializeComponent, and the PowerGraphs helper and the
  ''' Charting component are obtained after it; atd is first needed in FormInitialize.
  ''' </summary>
  Public Sub New(ByRef refs As ReferenceObjects)
    MyBase.New(refs)
    _refs = refs
    InitializeComponent()
    _powerGraphs = New PowerGraphs(_refs)
    _chartingRef = _refs.GetComponentRef("Charting")
  End Sub

  Public WriteOnly Property setLocation() As String
    Set(ByVal Value As String)
      assemblyLocation = Value
    End Set
  End Property
  Public Sub setpdoRef(ByRef pdo As Object)
    Me.Pdo = pdo
  End Sub
  Public WriteOnly Property setReportRef() As Object
    Set(ByVal Value As Object)
      Report = Value
    End Set
  End Property
  Public WriteOnly Property setTestSelectionRef() As Object
    Set(ByVal Value As Object)
      TestSelection = Value
    End Set
  End Property

  ''' <summary>
  ''' Exposes atd, the test data read by nearly every method here. It must be assigned before
  ''' FormInitialize, which dereferences atd.com and atd.power throughout.
  ''' </summary>
  Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
    Get
      Return atd
    End Get
    Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
      atd = Value
    End Set
  End Property
  Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
    Get
      Return True
    End Get
  End Property
  ''' <summary>
  ''' Records this form's hash code and the Emax group as the UI's current selection each time the
  ''' form gains focus.
  ''' </summary>
  Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
    UI.openFormData.selectedForm = Me.GetHashCode
    UI.activeFormSelectionGroup = Emax.name
  End Sub

  ''' <summary>
  ''' Builds the File, Edit, View, Options and Windows menus on menuBar. Several helpers receive
  ''' this form and atd, so atd must already be set.
  ''' </summary>
  Private Sub initMenu()
    Dim FileMenu As ToolStripMenuItem
    Dim EditMenu As ToolStripMenuItem
    Dim OptionsMenu As ToolStripMenuItem

    FileMenu = menuBar.Items.Add("&" & MultiLang.Translate("File"))
    With FileMenu.DropDownItems
      Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
      Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
      SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
      SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
      Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
      Dim printPreViewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
      Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
      Dim SaveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
      Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
      Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

      .Add(SaveTestDataMenu)
      .Add(SaveChangedDataMenu)
      .Add(saveChartDataAsMenu)
      .Add(saveBitmapMenu)
      .Add(New ToolStripSeparator)
      .Add(printPreViewMenu)
      .Add(printMenu)
      .Add(New ToolStripSeparator)
      .Add(closeMenu)
      .Add(closeAllMenu)
    End With
    ' Called only once both public save items are assigned, with this form and atd.
    isSaveDataEnabled(Me, atd)

    EditMenu = menuBar.Items.Add(MultiLang.Translate("Edit"))
    With EditMenu.DropDownItems
      Dim composeMCDMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
      .Add(composeMCDMenu)
    End With

    ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
    ' View items come from buildFormViewMenuButtons, keyed by the test's control-def name and the
    ' form ID that vc_Harm.FormID gives for the test type. The same form ID is used for the window
    ' list, report titles and drag-drop.
    buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId))

    OptionsMenu = menuBar.Items.Add(MultiLang.Translate("Options"))
    With OptionsMenu.DropDownItems
      Dim CorrectDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
      .Add(CorrectDisplayedDataMenu)
    End With
    OptionsMenu.DropDownItems.Add(New ToolStripSeparator)
    ' BaselineMenu must be assigned before CreateSetBaseLineMenu, which receives this form.
    BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
    CreateSetBaseLineMenu(Me, atd)

    menuBar.Items.Add(Me.WindowsMenu)
    AddWindowItemToAll(Me, atd, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId))
    ' When no View items were produced, both the View and Windows menus are hidden rather than
    ' showing empty drop-downs.
    If Me.ViewMenu.DropDownItems.Count = 0 Then
      Me.ViewMenu.Visible = False
      Me.WindowsMenu.Visible = False
    End If

    Me.Controls.Add(menuBar)
    Me.MainMenuStrip = menuBar

    MainMenuStrip = New MenuStrip
  End Sub
  Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
  End Sub
  Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub
  ''' <summary>
  ''' Sets atd.com.CloseAll before closing so that Form_Closed sees it and releases the child forms;
  ''' a plain Close leaves the flag as it was.
  ''' </summary>
  Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    atd.com.CloseAll = True
    Me.Close()
  End Sub
  Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    SaveTestData()
  End Sub
  Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    SaveChangedData(Me, atd, False)
  End Sub
  Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      Dim excelView As New FarPoint.Win.Spread.FpSpread 'NEEDS TO SAVE TO FILE SO NO VISIBLE VIEW IS REQUIRED
      ' The dialog opens in the UI's last save location and suggests a name stamped to the second,
      ' data_ plus yyyyMMddHHmmss plus .xls. Cancelling skips the export entirely.
      Dim fd As New SaveFileDialog
      fd.DefaultExt = "xml"
      fd.CheckFileExists = False
      fd.InitialDirectory = UI.GetFileSaveLocation
      fd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
      fd.Title = MultiLang.Translate("Save Data")
      fd.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"
      If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
        ' Remembers the chosen folder before exporting, so the next save dialog opens there even
        ' if the Excel write then fails.
        UI.UpdateDefaultSaveLocation(fd.FileName)
        ' Fills the off-screen spread from the primary chart group's series list, using the form
        ' caption as title. A False result from SaveExcel is reported to the user, while
        ' exceptions propagate to the caller.
        ExportToExcel.SaveChartDataToExcel(atd, Me.Text, excelView, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
        If Not excelView.SaveExcel(fd.FileName) Then
          MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
        End If
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub
  Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      Dim FileName As String = Me.Text
      ' A caption such as "Left | Right" splits into exactly two parts and only "Right" is kept; a
      ' caption with no bar or with several bars is used whole.
      Dim A() As String = FileName.Split("|")
      If A.Length = 2 Then
        FileName = A(1).Trim
      End If

      ' The header carries the name only while the image is saved and is hidden again afterwards,
      ' including in the catch, so the on-screen chart keeps no header.
      chart.Header.Text = FileName
      chart.Header.Visible = True
      _chartingRef.saveChartToFileDialog(chart, FileName)
      chart.Header.Visible = False
    Catch ex As Exception
      chart.Header.Visible = False

    End Try
  End Sub
  Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    print(False)
  End Sub
  Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    print(True)
  End Sub
  ''' <summary>
  ''' Rebuilds dsChartXML on every print or preview. The dataset is cleared, then chart info, report
  ''' header rows and the graph row are added. UpdateGraphInfo edits that graph row, so it must come
  ''' after AddGraphInfo.
  ''' </summary>
  Private Sub print(ByVal IsPreview As Boolean)
    atd.power.vc_Harm.dsChartXML.Clear()
    AddChartInfo()
    AddReportInfo()
    AddGraphInfo()
    UpdateGraphInfo()

    ' The report receives the objects returned by PrepareChart and PrepareGrid for the main chart,
    ' the legend chart and the nameplate grid, together with the dataset; IsPreview chooses
    ' preview or direct printing.
    Dim localchart As C1.Win.C1Chart.C1Chart = PrepareChart(chart)
    Dim localCHLegend As C1.Win.C1Chart.C1Chart = PrepareChart(ChartLegend)
    Dim localGridNP As FarPoint.Win.Spread.FpSpread = PrepareGrid(gridNamePlate, False, False)
    Report.showVCHarmonicsReport(localchart, localCHLegend, localGridNP, atd.power.vc_Harm.dsChartXML, IsPreview)

  End Sub
  Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
  End Sub
  ''' <summary>
  ''' Fills a composeDiagnosticMsg with the asset and test identifiers from atd.com and hands it to
  ''' the Messaging component by method name. Any failure is shown through Debug.DisplayError
  ''' instead of propagating.
  ''' </summary>
  Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    Dim _msgRef As Object
    Dim mobj As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

    Try
      _msgRef = UI.getComponentRef("Messaging")
      mobj.AssetOrgSite = atd.com.m_AssetOrgSite
      mobj.MsgTypeId = 1
      mobj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
      mobj.TestTypeID = atd.com.m_TestTypeId
      mobj.AssetName = atd.com.m_AssetName
      mobj.AssetUUID = atd.com.m_AssetUUID
      _msgRef.methodInterface("composeDiagnosticMsg", mobj)
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub
  Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
    ' When the active selection's tech_type_id is 9, the corrections dialog is refused with an
    ' information box.
    If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
      MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If

    ' The dialog is given atd, this form as parent, the UI reference and assemblyLocation before
    ' its FormInitialize runs. It is then shown modally and disposed once it closes.
    Dim displayCorrectionform As New FormCorrectionsDialog(_refs, Me)
    displayCorrectionform.SetActiveTestData = atd
    displayCorrectionform.SetParentForm = Me
    displayCorrectionform.setUiRef(UI)
    displayCorrectionform.SetAssemblyLocation = assemblyLocation
    displayCorrectionform.FormInitialize()
    displayCorrectionform.StartPosition = FormStartPosition.CenterParent
    displayCorrectionform.ShowDialog(Me)
    displayCorrectionform.Dispose()

  End Sub

  ''' <summary>
  ''' Recomputes atd's power data with the corrected-data option and marks the test data as not
  ''' saved.
  ''' </summary>
  Public Sub CorrectDisplayUpdated()
    DisplayUpdater.UpdatePower(atd, DATAOPTION.CORRECTEDDATA)
    setDataSaved(atd, False)
  End Sub
  ''' <summary>
  ''' Flips the menu check first, so both charts receive the new state, then refreshes both charts
  ''' so the change is drawn at once.
  ''' </summary>
  Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    changeMenuButtonCheck(ShowPatternsMenu)
    _chartingRef.SetPatternUse(chart, atd.power.vc_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
    _chartingRef.SetPatternUse(ChartLegend, atd.power.vc_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
    chart.Refresh()
    ChartLegend.Refresh()
  End Sub
  Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    changeMenuButtonCheck(ShowMarkersMenu)
    _chartingRef.SetMarkerUse(chart, atd.power.vc_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
    _chartingRef.SetMarkerUse(ChartLegend, atd.power.vc_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
    chart.Refresh()
    ChartLegend.Refresh()
  End Sub
  Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
    With menuitem
      If .Checked Then
        .Checked = False
      Else
        .Checked = True
      End If
    End With
  End Sub
  Public WriteOnly Property ReturnDialogInput() As String
    Set(ByVal Value As String)
      DialogInputResult = Value
    End Set
  End Property
  ''' <summary>
  ''' Brings to front the form whose window-menu text matches the clicked item.
  ''' </summary>
  Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.SendFormToFront(atd, sender.text)
  End Sub
  Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
  End Sub
  ''' <summary>
  ''' Child forms are released only when the close came from Close All.
  ''' </summary>
  Private Sub Form_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    If atd.com.CloseAll Then
      ReleaseChildren(atd)
    End If
  End Sub
  Public Sub showForm()
    Show()
  End Sub
  ''' <summary>
  ''' Call once, after atd and assemblyLocation are set. isFormInitialize stays False until near the
  ''' end, so the scale and scroll handlers ignore the values set during setup. Any exception is
  ''' rethrown to the caller.
  ''' </summary>
  Public Function FormInitialize() As Boolean
    Try

      initMenu()
      AddContextMenus()

      _powerGraphs.VCHarmonics(chart, ChartLegend, atd)

      Dim c As C1.Win.C1Chart.ChartDataSeriesCollection
      ' Positions 0 to 8 must match the order in which VCHarmonics creates the series; a different
      ' count or order would bind check boxes to the wrong lines.
      c = chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
      cLine_I1 = c(0)
      cLine_I2 = c(1)
      cLine_I3 = c(2)
      cLine_V1 = c(3)
      cLine_V2 = c(4)
      cLine_V3 = c(5)
      cLine_V12 = c(6)
      cLine_V23 = c(7)
      cLine_V13 = c(8)


      Dim c2 As C1.Win.C1Chart.ChartDataSeriesCollection
      ' The legend series use the same positions. For example, chkV12 drives series 6 of the main
      ' chart and series 6 of the legend chart.
      c2 = ChartLegend.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
      cLinelegend_I1 = c2(0)
      cLinelegend_I2 = c2(1)
      cLinelegend_I3 = c2(2)
      cLinelegend_V1 = c2(3)
      cLinelegend_V2 = c2(4)
      cLinelegend_V3 = c2(5)
      cLinelegend_V12 = c2(6)
      cLinelegend_V23 = c2(7)
      cLinelegend_V13 = c2(8)

      ' Index 0 is Full, and index i from 1 to 7 reads x 2^i, so the list runs x 2, x 4 up to x
      ' 128 and index 2 is x 4. ChartZoom and SetSlider receive the index, not the factor.
      cboScale.Items.Add(MultiLang.Translate("Full"))
      For i As Integer = 1 To 7
        cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
      Next
      cboScale.SelectedIndex = 2            ' x 4

      ' Sets up the horizontal slider for x 4. The SelectedIndexChanged just raised was ignored
      ' because isFormInitialize is still False.
      _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)


      InitializeNamePlateData()

      ' set default series status
      chkI1.Checked = True
      chkI2.Checked = True
      chkI3.Checked = True
      chkV1.Checked = False
      chkV2.Checked = False
      chkV3.Checked = False
      chkV12.Checked = True
      chkV23.Checked = True
      chkV13.Checked = True
      chkV12.Checked = True
      chkV23.Checked = True
      chkV13.Checked = True
      ' CheckedChanged fires only when a value actually changes. Each box is therefore also passed
      ' directly to ChgSeriesStatus, so every series and legend entry matches its box and the
      ' toggle buttons start in the right enabled state.
      ChgSeriesStatus(chkI1)
      ChgSeriesStatus(chkI2)
      ChgSeriesStatus(chkI3)
      ChgSeriesStatus(chkV1)
      ChgSeriesStatus(chkV2)
      ChgSeriesStatus(chkV3)
      ChgSeriesStatus(chkV12)
      ChgSeriesStatus(chkV23)
      ChgSeriesStatus(chkV13)
      ChgSeriesStatus(chkV12)
      ChgSeriesStatus(chkV23)
      ChgSeriesStatus(chkV13)


      ' PlotMode is still 0 here. If this raises CheckedChanged, optLinear_Checked runs
      ' SelectOptLinear while isFormInitialize is False.
      optLinear.Checked = True
      ScrollHChart.Value = 0

      ' The probe label is worked out from atd's probe setting against the active selection's
      ' server probe list.
      lblValProbeSetting.Text = getProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)

      SetReportTitle(assemblyLocation, atd.power.vc_Harm, atd)

      ' New dataset named powerSpectrum whose tables are created by CreateChartDataSet. print
      ' clears and refills it, and DisplayChanged edits its chart info.
      atd.power.vc_Harm.dsChartXML = New DataSet("powerSpectrum")
      _chartingRef.CreateChartDataSet(atd.power.vc_Harm.dsChartXML)
      ChartLegend.Header.Text = MultiLang.Translate("Legend")

      formId = atd.power.vc_Harm.FormID(atd.com.m_TestTypeId)
      ' From here on, the scale combo and the scrollbar act on the chart.
      isFormInitialize = True

      Me.ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
      Return True
    Catch ex As Exception
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Called after the displayed data changes. VCHarmonics rebuilds both charts, so the nine series
  ''' of each are fetched again before visibility, zoom and plot mode are reapplied. Exceptions are
  ''' swallowed, leaving the form as far as it got.
  ''' </summary>
  Public Sub DisplayChanged()
    Try
      ' handle correct display
      _powerGraphs.VCHarmonics(chart, ChartLegend, atd)

      Dim c As C1.Win.C1Chart.ChartDataSeriesCollection
      c = chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
      cLine_I1 = c(0)
      cLine_I2 = c(1)
      cLine_I3 = c(2)
      cLine_V1 = c(3)
      cLine_V2 = c(4)
      cLine_V3 = c(5)
      cLine_V12 = c(6)
      cLine_V23 = c(7)
      cLine_V13 = c(8)

      Dim c2 As C1.Win.C1Chart.ChartDataSeriesCollection
      c2 = ChartLegend.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
      cLinelegend_I1 = c2(0)
      cLinelegend_I2 = c2(1)
      cLinelegend_I3 = c2(2)
      cLinelegend_V1 = c2(3)
      cLinelegend_V2 = c2(4)
      cLinelegend_V3 = c2(5)
      cLinelegend_V12 = c2(6)
      cLinelegend_V23 = c2(7)
      cLinelegend_V13 = c2(8)

      ' Reapplies each check box's current state to the newly built series and legend entries.
      setLinesToShow()

      ' Returns to x 4. isFormInitialize is still True here, so if the index changes,
      ' cboScale_SelectedIndexChanged also zooms and stores the index.
      cboScale.SelectedIndex = 2            ' x 4
      _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
      ' Both branches run SelectOptLinear first, which resets the zoom to x 4 and centres on the
      ' first point. In dB mode the dB plot is then applied on top. The fresh data is linear, so
      ' SelectOptLinear runs as before initialization (no conversion from dB).
      isFormInitialize = False
      If optLinear.Checked = True Then
        SelectOptLinear()
      Else
        SelectOptLinear()
        isFormInitialize = True
        SelectOptDB()
      End If
      isFormInitialize = True

      ' The probe label is recomputed without a server probe list and written into the chart info
      ' already in dsChartXML.
      lblValProbeSetting.Text = getProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
      _chartingRef.EditChartInfo(atd.power.vc_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Each box is matched by name in ChgSeriesStatus, so the array order (V13 before V23) does not
  ''' need to follow the chart order.
  ''' </summary>
  Private Sub setLinesToShow()
    Dim ctrlArray() As CheckBox = {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
    For i As Short = 0 To ctrlArray.GetUpperBound(0)
      ChgSeriesStatus(ctrlArray(i))
      ChgSeriesStatus(ctrlArray(i))
    Next
  End Sub
  ''' <summary>
  ''' Builds the nameplate panel from the asset summary, keeps its first child as gridNamePlate for
  ''' printing, and docks it to fill PanelNP. Failures are rethrown to FormInitialize.
  ''' </summary>
  Private Sub InitializeNamePlateData()
    Try
      Dim _npp As Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
      gridNamePlate = _npp.Controls(0)
      PanelNP.Controls.Add(_npp)
      _npp.Dock = DockStyle.Fill
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Zooms only after initialization, and stores the chosen index in vc_Harm.ScaleIndex so it stays
  ''' with the test data.
  ''' </summary>
  Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
    If isFormInitialize Then
      _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
      atd.power.vc_Harm.ScaleIndex = sender.SelectedIndex
    End If
  End Sub
  ''' <summary>
  ''' Scrolls the zoomed x-axis window; ignored until initialization has finished.
  ''' </summary>
  Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
    If isFormInitialize Then _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart)
  End Sub
  ''' <summary>
  ''' All twelve toggle buttons share PhaseSelection, which takes the target boxes and the on or off
  ''' state from the button's name.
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
  ''' Any name containing "off", in any case, clears the boxes; any other name sets them. Group
  ''' buttons act on I1 to I3, V1 to V3, or V12, V23 and V13. Phase buttons act on one phase's
  ''' current, phase voltage and line voltage; for example, Phase2 covers I2, V2 and V23. Each box
  ''' that actually changes raises its CheckedChanged, so one click can replot up to three times.
  ''' </summary>
  Private Sub PhaseSelection(ByVal c As Control)
    Dim status As Boolean = True
    If c.Name.ToLower.Contains("off") Then status = False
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
    End Select
  End Sub
  ''' <summary>
  ''' Maps a box by name to its main series and legend series. Checked shows the series and its
  ''' legend entry; unchecked sets Exclude and drops the entry. An unknown name returns before any
  ''' replot. After a match, the chart is replotted in the current PlotMode and the toggle buttons
  ''' are re-evaluated.
  ''' </summary>
  Private Sub ChgSeriesStatus(ByVal c As CheckBox)
    Dim seriesIndex As Integer = -1
    Dim status As Boolean = c.Checked
    Dim mode As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
    If status Then mode = C1.Win.C1Chart.SeriesDisplayEnum.Show
    Select Case c.Name
      Case "chkI1"
        cLine_I1.Display = mode
        cLinelegend_I1.LegendEntry = status
      Case "chkI2"
        cLine_I2.Display = mode
        cLinelegend_I2.LegendEntry = status
      Case "chkI3"
        cLine_I3.Display = mode
        cLinelegend_I3.LegendEntry = status
      Case "chkV1"
        cLine_V1.Display = mode
        cLinelegend_V1.LegendEntry = status
      Case "chkV2"
        cLine_V2.Display = mode
        cLinelegend_V2.LegendEntry = status
      Case "chkV3"
        cLine_V3.Display = mode
        cLinelegend_V3.LegendEntry = status
      Case "chkV12"
        cLine_V12.Display = mode
        cLinelegend_V12.LegendEntry = status
      Case "chkV23"
        cLine_V23.Display = mode
        cLinelegend_V23.LegendEntry = status
      Case "chkV13"
        cLine_V13.Display = mode
        cLinelegend_V13.LegendEntry = status
      Case Else
        Exit Sub
    End Select
    VCFFTChartPlotting.ReplotHarmonicsChart(atd, chart, PlotMode)

    cmdButtonDisplay(c.Name)

  End Sub
  ''' <summary>
  ''' Updates the On and Off pair first for the type group and then for the phase containing the
  ''' changed box. Val of a Boolean gives -1 for True and 0 for False. A sum of -3 means all three
  ''' are on, so only Off is enabled; 0 means none are on, so only On is enabled; -1 or -2 enables
  ''' both. For example, chkI1 and chkI2 on with chkI3 off gives -2.
  ''' </summary>
  Private Sub cmdButtonDisplay(ByVal name As String)

    Dim zeroCheck As Integer
    Dim checkedStatus As String = MultiLang.Translate("On")

    Select Case name
      Case "chkI1", "chkI2", "chkI3"
        zeroCheck = Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked)
        If zeroCheck = -3 Then
          cmdToggleIOff.Enabled = True
          cmdToggleIOn.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdToggleIOff.Enabled = False
          cmdToggleIOn.Enabled = True
        Else
          cmdToggleIOff.Enabled = True
          cmdToggleIOn.Enabled = True
        End If
      Case "chkV1", "chkV2", "chkV3"
        zeroCheck = Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked)
        If zeroCheck = -3 Then
          cmdToggleVOff.Enabled = True
          cmdToggleVOn.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdToggleVOff.Enabled = False
          cmdToggleVOn.Enabled = True
        Else
          cmdToggleVOff.Enabled = True
          cmdToggleVOn.Enabled = True
        End If
      Case "chkV12", "chkV23", "chkV13"
        zeroCheck = Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked)
        If zeroCheck = -3 Then
          cmdToggleVVOff.Enabled = True
          cmdToggleVVOn.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdToggleVVOff.Enabled = False
          cmdToggleVVOn.Enabled = True
        Else
          cmdToggleVVOff.Enabled = True
          cmdToggleVVOn.Enabled = True
        End If
      Case Else
        Exit Sub
    End Select

    checkedStatus = MultiLang.Translate("On")

    ' The same box also belongs to a phase triple; for example, chkV23 falls in phase 2 with chkI2
    ' and chkV2.
    Select Case name
      Case "chkI1", "chkV1", "chkV12"
        zeroCheck = Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked)
        If zeroCheck = -3 Then
          cmdTogglePhase1Off.Enabled = True
          cmdTogglePhase1On.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdTogglePhase1Off.Enabled = False
          cmdTogglePhase1On.Enabled = True
        Else
          cmdTogglePhase1Off.Enabled = True
          cmdTogglePhase1On.Enabled = True
        End If
      Case "chkI2", "chkV2", "chkV23"
        zeroCheck = Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked)
        If zeroCheck = -3 Then
          cmdTogglePhase2Off.Enabled = True
          cmdTogglePhase2On.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdTogglePhase2Off.Enabled = False
          cmdTogglePhase2On.Enabled = True
        Else
          cmdTogglePhase2Off.Enabled = True
          cmdTogglePhase2On.Enabled = True
        End If
      Case "chkI3", "chkV3", "chkV13"
        zeroCheck = Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked)
        If zeroCheck = -3 Then
          cmdTogglePhase3Off.Enabled = True
          cmdTogglePhase3On.Enabled = False
        ElseIf zeroCheck = 0 Then
          cmdTogglePhase3Off.Enabled = False
          cmdTogglePhase3On.Enabled = True
        Else
          cmdTogglePhase3Off.Enabled = True
          cmdTogglePhase3On.Enabled = True
        End If
      Case Else
        Exit Sub
    End Select

  End Sub
  ''' <summary>
  ''' Adds seven rows (Title, TestName, Reporter, CreatedDate, TestDate, AssetName, AssetLocation)
  ''' to the ReportInfo table. Each row has a Name key, a label from the first row of the report
  ''' definition's DataAnalysis_Header table, and a value. Exceptions are swallowed, so a failure
  ''' keeps only the rows added before it.
  ''' </summary>
  Private Sub AddReportInfo()
    Try

      Dim ReportInfoDataTable As DataTable = atd.power.vc_Harm.dsChartXML.Tables("ReportInfo")
      Dim row As DataRow
      Dim dsReportDef As DataSet = Report.getReportLabelDef()
      row = ReportInfoDataTable.NewRow
      row("Name") = "Title"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("Title")
      Dim x As String = ReportTitle.Generate(assemblyLocation, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), "ShortTitle")
      ' The title value is the generated short title, followed by the asset name and the display
      ' test time in parentheses.
      row("Value") = x & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
      ReportInfoDataTable.Rows.Add(row)

      row = ReportInfoDataTable.NewRow
      row("Name") = "TestName"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
      row("Value") = ReportTitle.Generate(assemblyLocation, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), "FullTitle")
      ReportInfoDataTable.Rows.Add(row)
      row = ReportInfoDataTable.NewRow
      row("Name") = "Reporter"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
      row("Value") = atd.com.m_AgentName
      ReportInfoDataTable.Rows.Add(row)
      row = ReportInfoDataTable.NewRow
      row("Name") = "CreatedDate"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
      ' The created date is the local time at printing, formatted MM/dd/yyyy.
      row("Value") = Format(Now(), "MM/dd/yyyy")
      ReportInfoDataTable.Rows.Add(row)
      row = ReportInfoDataTable.NewRow
      row("Name") = "TestDate"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
      row("Value") = atd.com.m_GMTDisplayTestDateTime
      ReportInfoDataTable.Rows.Add(row)
      row = ReportInfoDataTable.NewRow
      row("Name") = "AssetName"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
      row("Value") = atd.com.m_AssetName
      ReportInfoDataTable.Rows.Add(row)
      row = ReportInfoDataTable.NewRow
      row("Name") = "AssetLocation"
      row("Display_Name") = dsReportDef.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
      row("Value") = atd.com.m_AssetLocation
      ReportInfoDataTable.Rows.Add(row)

    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Adds the probe row and a Health Level row to dsChartXML. When the health level ID is not -1,
  ''' the row shows the control's health name with atd's health colour; otherwise it shows the
  ''' control's HealthLevelID. Errors are swallowed.
  ''' </summary>
  Private Sub AddChartInfo()
    Try
      _chartingRef.AddChartInfo(atd.power.vc_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
      If atd.com.m_HealthLevelID <> -1 Then
        _chartingRef.AddChartInfo(atd.power.vc_Harm.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
      Else
        _chartingRef.AddChartInfo(atd.power.vc_Harm.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
      End If
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Adds the single GraphInfo row, for a bar graph named VC Harmonics. Displayed_Data and Scale
  ''' start empty and are filled in by UpdateGraphInfo, which reads row 0.
  ''' </summary>
  Private Sub AddGraphInfo()
    Try
      Dim GraphInfoTable As DataTable = atd.power.vc_Harm.dsChartXML.Tables("GraphInfo")
      Dim row As DataRow
      Dim dsReportDef As DataSet = Report.getReportLabelDef()
      row = GraphInfoTable.NewRow
      'Graph Info
      row("ShowGraph") = "True"
      row("Name") = MultiLang.Translate("VC Harmonics")
      row("Type") = "Bar"
      row("Displayed_Data") = ""
      row("Scale_Display_Name") = dsReportDef.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
      row("Scale") = ""
      GraphInfoTable.Rows.Add(row)
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Rewrites row 0 of GraphInfo with the plot mode, Linear when PlotMode is LinearPlot and DB
  ''' otherwise, and with the zoom text.
  ''' </summary>
  Private Sub UpdateGraphInfo()
    Try
      Dim GraphinfoDataTable As DataTable = atd.power.vc_Harm.dsChartXML.Tables("GraphInfo")
      If PlotMode = LinearPlot Then
        GraphinfoDataTable.Rows(0).Item("Displayed_Data") = MultiLang.Translate("Linear")
      Else                                            'dB
        GraphinfoDataTable.Rows(0).Item("Displayed_Data") = MultiLang.Translate("DB")
      End If
      ' Full zoom at index 0 leaves Scale empty; any other index stores the item text, such as x
      ' 4.
      If cboScale.SelectedIndex = 0 Then
        GraphinfoDataTable.Rows(0).Item("Scale") = ""
      Else
        GraphinfoDataTable.Rows(0).Item("Scale") = cboScale.SelectedItem
      End If
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Both radio buttons raise CheckedChanged when the mode switches. The guard ignores the button
  ''' being unchecked and a re-selection of the mode already shown.
  ''' </summary>
  Private Sub optLinear_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
    If PlotMode = LinearPlot Or optLinear.Checked = False Then Exit Sub
    SelectOptLinear()
  End Sub
  ''' <summary>
  ''' Plots linear, passing isFormInitialize to the conversion routine, then records the mode,
  ''' resets the zoom to x 4, centres on the smallest x value and puts the scrollbar at 0.
  ''' </summary>
  Private Sub SelectOptLinear()
    vcHarmonics_ConvertAndPlotLinear(atd, chart, isFormInitialize)
    PlotMode = LinearPlot
    Dim chGroupNum As Short = atd.power.vc_Harm.chGroup_Prm
    ' Setting the index to the value it already holds raises no SelectedIndexChanged, so the zoom
    ' is applied directly here. Any other index is changed to 2, and the handler then zooms if
    ' initialization has finished.
    If cboScale.SelectedIndex = 2 Then
      _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupNum), cboScale.SelectedIndex, ScrollHChart)
    Else
      cboScale.SelectedIndex = 2
    End If
    _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroupNum).ChartData.MinX, chGroupNum, 0)
    ScrollHChart.Value = 0
  End Sub
  Private Sub optDB_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged
    If PlotMode = dBPlot Or optDB.Checked = False Then Exit Sub
    SelectOptDB()
  End Sub
  ''' <summary>
  ''' Converts and plots in dB with the same isFormInitialize flag. Unlike the linear path, it
  ''' leaves the zoom and scroll position as they are.
  ''' </summary>
  Private Sub SelectOptDB()
    vcHarmonics_ConvertAndPlotDB(atd, chart, isFormInitialize)
    PlotMode = dBPlot
  End Sub
  ''' <summary>
  ''' Builds the form's context menu with two items whose checks are mutually exclusive, starting in
  ''' Show All.
  ''' </summary>
  Public Sub AddContextMenus()
    Try
      ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
      ctxtMenuShowGraphOnly.Checked = False

      ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
      ctxtMenuShowAll.Checked = True

      Me.showGraphMenu = New System.Windows.Forms.ContextMenu
      Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowGraphOnly)
      Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowAll)
      Me.ContextMenu = showGraphMenu
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' The early exit keeps the size change from being applied twice. Restores the three panels and
  ''' grows the form by their space; for example, a 700-wide form with a 200-wide PanelRight returns
  ''' to 900.
  ''' </summary>
  Public Overrides Sub MenuShowAll()
    If ctxtMenuShowAll.Checked Then Exit Sub
    PanelTop.Visible = True
    PanelBottom.Visible = True
    PanelRight.Visible = True
    ctxtMenuShowGraphOnly.Checked = False
    ctxtMenuShowAll.Checked = True
    Me.Width = Me.Width + PanelRight.Width
    Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)
  End Sub
  ''' <summary>
  ''' Mirror of MenuShowAll: hides the panels and shrinks the form by their sizes so the chart area
  ''' stays the same. The menu checks record which mode is active.
  ''' </summary>
  Public Overrides Sub MenuShowGraphOnly()
    If ctxtMenuShowGraphOnly.Checked Then Exit Sub
    PanelTop.Visible = False
    PanelBottom.Visible = False
    PanelRight.Visible = False
    ctxtMenuShowGraphOnly.Checked = True
    ctxtMenuShowAll.Checked = False
    Me.Width = Me.Width - PanelRight.Width
    Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)
  End Sub

  Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
    MenuShowAll()
  End Sub

  Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
    MenuShowGraphOnly()
  End Sub
  ''' <summary>
  ''' Clicking the chart or opening the context menu brings this form to the front.
  ''' </summary>
  Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
    Me.BringToFront()
  End Sub
  Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
    Me.BringToFront()
  End Sub
  ''' <summary>
  ''' Starts a chart drag-drop with the left button when Ctrl is held or the pointer is over the
  ''' plot area. The form ID is passed in two argument slots, along with the current zoom index.
  ''' </summary>
  Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
    If e.Button = System.Windows.Forms.MouseButtons.Left Then
      If System.Windows.Forms.Control.ModifierKeys = Keys.Control Or Me.chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
        PerformChartDoDragDrop(atd, chart, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
      End If
    End If
  End Sub

  Private Sub PanelTop_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PanelTop.Paint
  End Sub
  ''' <summary>
  ''' Saves through SaveTest with a SavePowerData built around atd, and always returns True.
  ''' </summary>
  Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
    SaveTest(New SavePowerData(atd))
    Return True
  End Function

  ''' <summary>
  ''' Axis unit spacings saved on the change from Normal to Maximized and written back on the change
  ''' from Maximized to Normal.
  ''' </summary>
  Private prevXMajor As Double
  Private prevXMinor As Double
  Private prevYMajor As Double
  Private prevYMinor As Double
  Private prevY2Major As Double
  Private prevY2Minor As Double
  ''' <summary>
  ''' Starts as Minimized, so the first Resize in any other state only records that state, without
  ''' saving or restoring.
  ''' </summary>
  Private LastWindowState As FormWindowState = FormWindowState.Minimized
  Private Sub FormVCHarmonics_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    ' Resizes within the same window state are ignored; only changes of state matter.
    If Me.WindowState = LastWindowState Then
      Return
    End If
    ' Only the direct Normal-to-Maximized and Maximized-to-Normal changes act; a change that
    ' passes through Minimized skips the save or the restore.
    If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
      'save when go from Normal to Maximized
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
      'reset when go Maximized to Normal
      If chart IsNot Nothing Then
        chart.ChartArea.AxisX.UnitMajor = prevXMajor
        chart.ChartArea.AxisX.UnitMinor = prevXMinor
        chart.ChartArea.AxisY.UnitMajor = prevYMajor
        chart.ChartArea.AxisY.UnitMinor = prevYMinor
        chart.ChartArea.AxisY2.UnitMajor = prevY2Major
        chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
        ' After the saved units are written back, auto major, auto minor and auto origin are
        ' turned on for all three axes, and the form is redrawn.
        chart.ChartArea.AxisX.AutoMajor = True
        chart.ChartArea.AxisX.AutoMinor = True
        chart.ChartArea.AxisX.AutoOrigin = True
        chart.ChartArea.AxisY.AutoMajor = True
        chart.ChartArea.AxisY.AutoMinor = True
        chart.ChartArea.AxisY.AutoOrigin = True
        chart.ChartArea.AxisY2.AutoMajor = True
        chart.ChartArea.AxisY2.AutoMinor = True
        chart.ChartArea.AxisY2.AutoOrigin = True
        Update()
        Refresh()
      End If

    End If

    ' Remembers the state so the next Resize can tell which change happened.
    LastWindowState = Me.WindowState
  End Sub
End Class
