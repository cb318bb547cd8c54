' Sets up the eccentricity spectrum form and its File, Edit, View, Options and Windows menus, and
' handles the file-level menu actions. The host first hands in references through the write-only
' setters and ActiveTestData. FormInitialize then builds the grids, chart series handles, scale
' and tolerance lists and the chart dataset from that test data, and it reads UI through _refs.
' initMenu builds the menu bar. Its Save and Close handlers call shared helpers or set flags on
' atd. print sends prepared copies of the charts and grids, with the dataset built during
' initialization, to the report reference.
Option Strict Off

Imports ZenroLin.belmemex
Imports ZenroLin.belmemex.emax
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization
Imports FarPoint.Win.Spread
Imports Emax.belmemex.emax.charts
Imports ZenroLin
Imports ZenroLin.Simplified
Imports belmemex.util

Partial Public Class EccentricitySpectrumForm
  Inherits ClsFormControlUtil
  Implements ISaveTestData
  Implements IFormStackable

  ''' <summary>
  ''' Typed as Object, so with Option Strict Off every member call on UI is resolved at run time,
  ''' and a misspelt member fails only when that line executes.
  ''' </summary>
  Private ReadOnly Property UI As Object
      Get
          Return _refs.UI
      End Get
  End Property

  ''' <summary>
  ''' The setters below only store what the host passes in and do no checking. Later methods use
  ''' these fields, so the host must set them before those methods run.
  ''' </summary>
  Public WriteOnly Property setLocation As String
      Set(value As String)
          assemblyLocation = value
      End Set
  End Property

  ''' <summary>
  ''' Although pdo is ByRef, the parameter is only read, so the caller's variable is never changed
  ''' here.
  ''' </summary>
  Public Sub setpdoRef(ByRef pdo As Object)
      _pdoRef = pdo
  End Sub
  ''' <summary>
  ''' print calls showEccenSpectrumReport through this reference, so it must be set before Print or
  ''' Print Preview is used.
  ''' </summary>
  Public WriteOnly Property setReportRef As Object
      Set(value As Object)
          _reportRef = value
      End Set
  End Property
  Public WriteOnly Property setTestSelectionRef As Object
      Set(value As Object)
          _testSelectionRef = value
      End Set
  End Property

  ' if you only enable ResizeGraphOnly then you will not be able to enlarge graphs
  ' but you will be able to make the graphs smaller
  Public Property ActiveTestData As ActiveTestData
      Get
          ' FormInitialize and initMenu both read atd directly, so this property must be assigned
          ' before either runs.
          Return atd
      End Get
      Set(ByVal Value As ActiveTestData)
          atd = Value
      End Set
  End Property

  Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
      Get
          Return True
      End Get
  End Property

  Public WriteOnly Property setCursorName As String
      Set(value As String)
          _cursorName = value
      End Set
  End Property

  ''' <summary>
  ''' Records this form's hash code as the selected form in the UI's open-form data, so the UI can
  ''' tell which open form last had focus.
  ''' </summary>
  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
      UI.openFormData.selectedForm = Me.GetHashCode()
      UI.activeFormSelectionGroup = Emax.name
  End Sub

  ''' <summary>
  ''' Returns True when every step succeeds; any exception is thrown again to the caller, so False
  ''' is never returned. The order matters: the charting reference comes before the zoom helper and
  ''' slider, the chart series exist before their handles are cached, and the chart dataset exists
  ''' before the info blocks are added.
  ''' </summary>
  Public Function FormInitialize() As Boolean
      Dim i As Integer

      Try
          Dim prevSpeed As Single

          ' Both grids are set to read-only before DisplayGridTestData and DisplayGridSpectrum
          ' fill them further down.
          Call Global.belmemex.util.Spreads.defaultGridSetup(gridSpectrum, OperationMode.ReadOnly)
          Call Global.belmemex.util.Spreads.defaultGridSetup(gridTestData, OperationMode.ReadOnly)

          ' need handle to the 'UI UserInterface' so references can be
          ' obtained for 'Consultants', 'Companies', 'Couplings', 'Customers', 'Engineers', 'Users ...
          _chartingRef = UI.getComponentRef("Charting")
          ' The zoom helper wraps the charting component obtained on the line above, so that
          ' lookup must come first.
          _chartZoom = New ChartZoom(_chartingRef)
          _eccenRef = New calculations.Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)

          Call DisablePanelMessage()

          ' The bar count is copied from the common test data into the spectrum settings before
          ' the graph is built from atd.
          atd.eccen.Spec.NPBars = atd.com.m_NPBars
          ' Speed is captured before the graph and calculation setup, so any change made during
          ' setup is caught by the comparison further down.
          prevSpeed = atd.eccen.Speed

          ' Spectrum fills both the chart and the legend. The handles cached below assume its
          ' series order in the primary group: indexes 0 to 4 and 6 are taken, and index 5 is not
          ' cached.
          _eccenGraphs.Spectrum(chart, ChartLegend, atd)
          With chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
              cLineChart_I1 = .Item(0)
              cLineChart_I2 = .Item(1)
              cLineChart_I3 = .Item(2)
              cLineChart_Alarm = .Item(3)
              cLineChart_Alert = .Item(4)
              cLineChart_VLine = .Item(6)
          End With

          With ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
              cLinelegend_I1 = .Item(0)
              cLinelegend_I2 = .Item(1)
              cLinelegend_I3 = .Item(2)
          End With


          ' Index 0 is Full and indexes 1 to 7 show powers of two. For example, ScaleIndex 3
          ' selects "x 8" and ScaleIndex 7 selects "x 128".
          cboScale.Items.Add(MultiLang.Translate("Full"))
          For i = 1 To 7
              cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
          Next

          cboScale.SelectedIndex = atd.eccen.Spec.ScaleIndex
          ' The slider receives the same ScaleIndex as the combo box, so the scroll bar and the
          ' selected scale start out in step.
          _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart, atd.eccen.Spec.ScaleIndex)

          ' The list holds 19 values, 3 through 21. Index 3 therefore selects the value 6, not 3.
          For i = 3 To 21
              cboTolerance.Items.Add(i)
          Next
          cboTolerance.SelectedIndex = 3

          Call DisplayGridTestData(True)
          Call DisplayGridSpectrum(True)


          ' After these two lines, I1 and alarms are checked while I2 and I3 are unchecked.
          chkI1.Checked = True : chkI2.Checked = True : chkI3.Checked = True
          chkAlarms.Checked = True

          chkI2.Checked = False : chkI3.Checked = False


          lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, Nothing)


          ' A fresh dataset named EccenSpectrum replaces any earlier one. print later passes this
          ' same dataset to the report.
          With atd.eccen.Spec
              .dsChartXML = New DataSet("EccenSpectrum")
              _chartingRef.CreateChartDataSet(.dsChartXML)
          End With
          AddChartInfo()
          AddReportInfo()
          AddGraphInfo()

          ' Or evaluates both conditions. When speed is 0 or its status is Absent, the vertical
          ' line box is cleared and ChgSeriesStatus is applied to it at once.
          If atd.eccen.Speed = 0 Or atd.eccen.Speed_lc_status = LCStatus.Absent Then
              chkVerticle.Checked = False
              ChgSeriesStatus(chkVerticle)
          Else
              chkVerticle.Checked = True
          End If

          ' If setup changed the speed, the new value is written through SaveEccentricityData and
          ' the data is flagged as saved. For example, a start speed of 1800 that setup changed to
          ' 1795 triggers the update.
          If prevSpeed <> atd.eccen.Speed Then
              Dim dal As New SaveEccentricityData(atd)
              dal.Update_Eccen_SpeedChanged()
              FormControlSharedMethods.setDataSaved(atd, True)
          End If

          ' The flag is raised only after every chart, grid and info step has finished, and before
          ' translation and form id setup.
          isFormInitialize = True

          Call MultiLang.TranslateSpreadSheet(gridSpectrum)
          Call MultiLang.TranslateSpreadSheet(gridTestData)
          Me.ChartLegend.Header.Text = MultiLang.Translate("Legend")
          ' The form id depends on the test type, so the same spectrum settings can yield
          ' different ids for different tests.
          Me.FormId = atd.eccen.Spec.FormID(atd.com.m_TestTypeId)
          Me.MenuShowGraphOnly()
          Return True
      Catch ex As Exception
          Throw ex
      End Try
  End Function

#Region "Menu Events"

  ''' <summary>
  ''' Initialize the menu bar
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub initMenu()
      Dim item As ToolStripMenuItem
      Try
          ' Items.Add(String) returns a ToolStripItem. Assigning it to a ToolStripMenuItem relies
          ' on Option Strict Off, and works because the item created is a ToolStripMenuItem.
          Dim FileMenu As ToolStripMenuItem = menuBar.Items.Add("&File")

          Dim showInClipBoardMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Show In Clipboard"),
              Nothing,
              New EventHandler(AddressOf showInClipBoardMenu_Click))

          Dim saveChartDataAsMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Save Data As"),
              Nothing,
              New EventHandler(AddressOf saveChartDataAsMenu_Click),
              Keys.Control Or Keys.Shift Or Keys.S)

          ' The Save Test Data and Save Changed Data items are kept in fields, and they are added
          ' to the File menu before isSaveDataEnabled is called with this form below. Their
          ' shortcuts are Ctrl+S and Ctrl+Alt+S, which differ from Ctrl+Shift+S on Save Data As.
          SaveTestDataMenu = New ToolStripMenuItem(
              MultiLang.Translate("Save Test Data"),
              Nothing,
              New EventHandler(AddressOf SaveTestDataMenu_Click),
              Keys.Control Or Keys.S)

          SaveChangedDataMenu = New ToolStripMenuItem(
              MultiLang.Translate("Save Changed Data"),
              Nothing,
              New EventHandler(AddressOf SaveChangedDataMenu_Click),
              Keys.Control Or Keys.Alt Or Keys.S)

          Dim saveBitmapMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Save Graph Image As..."),
              Nothing,
              New EventHandler(AddressOf saveBitmapMenu_Click))

          Dim printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Print Preview"),
              Nothing,
              New EventHandler(AddressOf printPreviewMenu_Click))

          Dim printMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Print..."),
              Nothing,
              New EventHandler(AddressOf printMenu_Click))

          Dim saveAsExcelMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Save Graph Data as Excel..."),
              Nothing,
              New EventHandler(AddressOf saveAsExcelMenu_Click))

          ' Close uses Ctrl+X and Close All uses Ctrl+Shift+X, so the Cut key combination closes
          ' this form.
          Dim closeMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Close"),
              Nothing,
              New EventHandler(AddressOf closeMenu_Click),
              Keys.Control Or Keys.X)

          Dim closeAllMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Close All"),
              Nothing,
              New EventHandler(AddressOf closeAllMenu_Click),
              Keys.Control Or Keys.Shift Or Keys.X)

          With FileMenu.DropDownItems
              .Add(SaveTestDataMenu)
              .Add(SaveChangedDataMenu)
              .Add(saveChartDataAsMenu)
              .Add(saveBitmapMenu)
              .Add(New ToolStripSeparator())
              .Add(printPreviewMenu)
              .Add(printMenu)
              .Add(New ToolStripSeparator())
              .Add(closeMenu)
              .Add(closeAllMenu)
          End With
          FormControlSharedMethods.isSaveDataEnabled(Me, atd)

          'Edit menu
          Dim EditMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
          Dim NotesMenu As ToolStripMenuItem = New ToolStripMenuItem(
              MultiLang.Translate("Compose Message"),
              Nothing,
              New EventHandler(AddressOf NotesMenu_Click),
              Keys.Control Or Keys.M)

          With EditMenu.DropDownItems
              .Add(NotesMenu)
          End With

          ' View gets no drop-down items in this method; only the field is set here.
          ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))

          Dim optionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
          HarmonicsMenu = New ToolStripMenuItem(
              MultiLang.Translate("Show Harmonics"),
              Nothing,
              New EventHandler(AddressOf HarmonicsMenu_click))

          With optionsMenu.DropDownItems
              .Add(HarmonicsMenu)
          End With

          ' This submenu holds Auto and Manual. Only the Auto item is kept in a field; Manual is
          ' reachable only through its click handler.
          item = optionsMenu.DropDownItems.Add(MultiLang.Translate("Eccentricity"))
          _eccentricityAutoMenuItem = New ToolStripMenuItem(MultiLang.Translate("Auto"), Nothing, New EventHandler(AddressOf EccenAuto_click))
          Dim eccentricityManualMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Manual"), Nothing, New EventHandler(AddressOf EccenManualMenu_click))

          With item.DropDownItems
              .Add(_eccentricityAutoMenuItem)
              .Add(eccentricityManualMenuItem)
          End With

          ' windowing functions 
          Dim funcMenu As ToolStripMenuItem = optionsMenu.DropDownItems.Add("&" & MultiLang.Translate("Window Functions"))
          funcRectangleMenu = New ToolStripMenuItem(MultiLang.Translate("Rectangle"), Nothing, New EventHandler(AddressOf funcRectangleMenu_click))
          funcTriangularMenu = New ToolStripMenuItem(MultiLang.Translate("Triangular"), Nothing, New EventHandler(AddressOf funcTriangularMenu_click))
          funcSineMenu = New ToolStripMenuItem(MultiLang.Translate("Sine"), Nothing, New EventHandler(AddressOf funcSineMenu_click))
          funcSineCubedMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Cubed"), Nothing, New EventHandler(AddressOf funcSineCubedMenu_click))
          funcSineFourthMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Fourth"), Nothing, New EventHandler(AddressOf funcSineFourthMenu_click))
          funcHammingMenu = New ToolStripMenuItem(MultiLang.Translate("Hamming"), Nothing, New EventHandler(AddressOf funcHammingMenu_click))
          funcHanningMenu = New ToolStripMenuItem(MultiLang.Translate("Hanning"), Nothing, New EventHandler(AddressOf funcHanningMenu_click))
          funcBlackmanMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman"), Nothing, New EventHandler(AddressOf funcBlackmanMenu_click))
          funcBlackmanHarris3aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3a"), Nothing, New EventHandler(AddressOf funcBlackmanHarris3aMenu_click))
          funcBlackmanHarris3bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3b"), Nothing, New EventHandler(AddressOf funcBlackmanHarris3bMenu_click))
          funcBlackmanHarris4aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4a"), Nothing, New EventHandler(AddressOf funcBlackmanHarris4aMenu_click))
          funcBlackmanHarris4bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4b"), Nothing, New EventHandler(AddressOf funcBlackmanHarris4bMenu_click))
          funcGuassianMenu = New ToolStripMenuItem(MultiLang.Translate("Guassian"), Nothing, New EventHandler(AddressOf funcGuassianMenu_click))

          With funcMenu.DropDownItems
              .Add(funcRectangleMenu)
              .Add(funcTriangularMenu)
              .Add(funcSineMenu)
              .Add(funcSineCubedMenu)
              .Add(funcSineFourthMenu)
              .Add(funcHammingMenu)
              .Add(funcHanningMenu)
              .Add(funcBlackmanMenu)
              .Add(funcBlackmanHarris3aMenu)
              .Add(funcBlackmanHarris3bMenu)
              .Add(funcBlackmanHarris4aMenu)
              .Add(funcBlackmanHarris4bMenu)
              .Add(funcGuassianMenu)
          End With

          Dim correctDisplayedDataMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
          Dim changeSpeedMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Change Speed"), Nothing, New EventHandler(AddressOf ChangeSpeedMenu_click))
          Dim changeBars As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Change Bars"), Nothing, New EventHandler(AddressOf ChangeBarsMenu_click))
          Dim estimateBars As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Estimate Bars"), Nothing, New EventHandler(AddressOf EstimateBarsMenu_click))

          With optionsMenu.DropDownItems
              .Add(correctDisplayedDataMenu)
              .Add(changeSpeedMenu)
              .Add(changeBars)
              .Add(estimateBars)
              .Add(New ToolStripSeparator())
          End With
          ' The Base Line item is assigned to its field before CreateSetBaseLineMenu runs with
          ' this form and atd.
          BaselineMenu = optionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
          CreateSetBaseLineMenu(Me, atd)

          Dim GraphLineStyleMenu As ToolStripMenuItem = optionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
          ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
          ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))

          With GraphLineStyleMenu.DropDownItems
              .Add(ShowPatternsMenu)
              .Add(ShowMarkersMenu)
          End With

          ' WindowsMenu is added last, so it appears at the right-hand end of the bar after
          ' Options.
          menuBar.Items.Add(WindowsMenu)
          Me.Controls.Add(menuBar)
          MainMenuStrip = menuBar
          Me.MainMenuStrip = New MenuStrip

      Catch ex As Exception
          Throw
      End Try
  End Sub

#End Region

  Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
  End Sub
  Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      Close()
  End Sub
  Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      ' The CloseAll flag on the common data is set before this form closes, so it is already in
      ' place when the close happens.
      atd.com.CloseAll = True
      Close()
  End Sub
  Private Sub SaveTestDataMenu_Click(sender As Object, e As EventArgs)
      SaveTestData()
  End Sub
  Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
      Call SaveChangedData(Me, Me.atd, False)
  End Sub

  ''' <summary>
  ''' The default file name carries a yyyyMMddHHmmss stamp, so default names sort in time order. The
  ''' chosen path is saved as the default location before the export runs. SaveExcel returning False
  ''' shows a message; any other exception is thrown again.
  ''' </summary>
  Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      Try
          Dim results As FpSpread
          results = New FpSpread
          Dim result As DialogResult
          Dim path As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
          path.DefaultExt = "xls"
          path.CheckFileExists = False
          path.InitialDirectory = UI.GetFileSaveLocation
          path.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
          path.Title = MultiLang.Translate("Save Data")
          path.FileName = "data_" + Format(Now(), "yyyyMMddHHmmss") + ".xls"
          result = path.ShowDialog()
          If (result = System.Windows.Forms.DialogResult.OK) Then
              Call UI.UpdateDefaultSaveLocation(path.FileName)
              Call ExportToExcel.SaveChartDataToExcel(Me.atd, Me.Text, results, chart.ChartGroups(Me.atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList,
                                                      0, 3, Nothing, -1, 0)

              If Not results.SaveExcel(path.FileName) Then
                  MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
              End If
          End If
      Catch ex As System.Exception
          Throw ex
      End Try
  End Sub
  ''' <summary>
  ''' The title is the form text. When the text splits on "|" into exactly two parts, the trimmed
  ''' second part is used, so "A | B" gives "B". Text with no "|", or with two or more, is used
  ''' whole. The chart header is shown only while saving, and Finally hides it again even after an
  ''' error.
  ''' </summary>
  Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      Try
          Dim filename As String
          Dim title As String
          filename = Me.Text
          title = filename
          Dim result As String() = title.Split("|")
          If result.Length = 2 Then title = result(1).Trim
          chart.Header.Text = title
          chart.Header.Visible = True
          _chartingRef.saveChartToFileDialog(chart, title)
      Catch
          MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
      Finally
          chart.Header.Visible = False
      End Try
  End Sub

  Private Sub printMenu_Click(sender As Object, e As EventArgs)
      print(False)
  End Sub

  Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
      print(True)
  End Sub

  ''' <summary>
  ''' UpdateGraphInfo runs first so the prepared chart copies carry current info. The spectrum grid
  ''' is the only grid prepared with True as its second argument. The dataset passed on is the one
  ''' created in FormInitialize, so the form must be initialized before printing.
  ''' </summary>
  Private Sub print(IsPreview As Boolean)
      UpdateGraphInfo()

      Dim chartOut = PrintingPreparation.PrepareChart(chart)
      Dim chartLegendOut = PrintingPreparation.PrepareChart(ChartLegend)
      Dim gridNamePlateOut = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
      Dim gridSpectrumOut = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
      Dim gridTestDateOut = PrintingPreparation.PrepareGrid(gridTestData, False, False)

      _reportRef.showEccenSpectrumReport(chartOut, chartLegendOut, gridNamePlateOut, gridSpectrumOut, gridTestDateOut, atd.eccen.Spec.dsChartXML, IsPreview)
  End Sub

  Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

End Class
