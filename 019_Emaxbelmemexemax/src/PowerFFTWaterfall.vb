' Shows power FFT spectra for a list of tests as a waterfall chart, one phase at a time, next to a
' checkable list of the same tests with three scalar values each. The constructor wraps each test
' in a nested DataPointItem, which computes the spectrum and keeps one chart series per phase; all
' of those series go onto the chart, and the phase radio buttons decide which third of them is
' enabled. The list rows hold their DataPointItem in Tag, so checking a row flips that item's
' Enabled flag and its series for the current phase. Next and Previous step the chart's highlight,
' and the list row holding the highlighted series is painted red.
Imports Emax.belmemex.emax.calculations
Imports ZenroLin.belmemex.emax
Imports Util
Imports belmemex.util

Public Class PowerFFTWaterfall
  Inherits BelmemexForm

  Private Enum PhaseNumber
    PhaseOne
    PhaseTwo
    PhaseThree
  End Enum

  ''' <summary>
  ''' Kept in the order received; its Count decides whether the Next/Previous buttons stay usable,
  ''' and it is handed whole to the voltage/current waterfall.
  ''' </summary>
  Private Property AtdList As List(Of ActiveTestData)

  ''' <summary>
  ''' Creates a new PowerFFTWaterFall Form
  ''' </summary>
  Sub New(ByRef references As ReferenceObjects, testDataList As List(Of ActiveTestData))
    MyBase.New(references, True)

    Me.AtdList = testDataList

    ' Spectra are computed here, before InitializeComponent, since DataPointItem needs no
    ' controls; dataPointList already exists because field initializers run right after
    ' MyBase.New.
    For Each atd In testDataList
      Me.dataPointList.Add(New DataPointItem(atd, references))
    Next

    InitializeComponent()
    Me.Text = Me.ActiveAsset.name

    ' These steps need the designer controls and run in this order: series are added, the
    ' phase-one set is enabled, the list is filled, and only then is a series highlighted, so
    ' HighlightListViewItem finds rows to paint.
    AddSeriesDataToGraph()
    SwitchGraphDataToSeries(PhaseNumber.PhaseOne)
    PopulateScalarDataChart()

    Me.MoveToNextSeries()
    Me.DisableMovementButtonsIfSensible()
  End Sub

  Private Sub DisableMovementButtonsIfSensible()
    ' Counts every test, enabled or not; with a single test there is nothing to step to.
    If Me.AtdList.Count = 1 Then
      Me.btnNext.Enabled = False
      Me.btnPrevious.Enabled = False
    End If
  End Sub

  Private Sub SetSeriesAttributes(ByRef series As DataVisualization.Charting.Series, ByVal atd As ActiveTestData)
    series.Tag = atd
    series.ChartType = DataVisualization.Charting.SeriesChartType.FastLine
    series.LegendText = atd.com.m_GMTDisplayTestDateTime
  End Sub

  Private dataPointList As New List(Of DataPointItem)

  ''' <summary>
  ''' Phase whose series are enabled on the chart; ItemChecked and HighlightListViewItem use it to
  ''' pick a DataPointItem's series.
  ''' </summary>
  Private currentSelection As PhaseNumber = PhaseNumber.PhaseOne
  Private Function CalculateData(ByRef atd As ActiveTestData, ByRef displayData As Double()) As Boolean
    Dim pwr = New calculations.Power(ReferenceObjects.CreateReferenceObject(Me.UI), atd)
    If pwr.Calc_pw_FFT Then
      ReDim displayData(CType(atd.power.SampNum * 3, Integer))
      With atd.power
        MfcLibrary.CalcPower(.m_AdjustedRawData, displayData, 4, .PhaseRotationSeq, .PhaseConfiguration,
                  .MissingCurrents, .PhaseAngle, .SampNum, .SampFreq, 0,
                  .BelmemexTechTypeId, 1, Mode.Normal)
      End With
      Return True
    Else
      Return False
    End If
  End Function

  Private Sub AddSeriesDataToGraph()
    For Each dataPoint As DataPointItem In Me.dataPointList
      Me.WaterfallChart.AddSeries(dataPoint.PhaseOne, 0)
      Me.WaterfallChart.AddSeries(dataPoint.PhaseTwo, 0)
      Me.WaterfallChart.AddSeries(dataPoint.PhaseThree, 0)
    Next
    Me.WaterfallChart.SetAxisYTitle(MultiLang.Translate("Power (kW)"))
    Me.WaterfallChart.SetAxisXTitle(MultiLang.Translate("Frequency (Hz)"))

    Me.WaterfallChart.AxisY.LabelStyle.Format = "f2"
    Me.WaterfallChart.AxisX.LabelStyle.Format = "f0"
  End Sub

  Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
    Me.MoveToNextSeries()
  End Sub

  Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
    Me.MoveToPreviousSeries()
  End Sub

  Private Sub MoveToPreviousSeries()
    WaterfallChart.HighlightNextSeries()
    Dim index As Integer = WaterfallChart.CurrentSeriesIndex
    HighlightListViewItem(index)
  End Sub

  Private Sub MoveToNextSeries()
    WaterfallChart.HighlightPreviousSeries()
    Dim index As Integer = WaterfallChart.CurrentSeriesIndex
    HighlightListViewItem(index)
  End Sub

  ''' <summary>
  ''' Every row is reset to black first, so an index outside 0 to Count-1 leaves no row red. The
  ''' index only serves as a bounds check; the row is found by comparing each item's series for the
  ''' current phase with the chart's selected series, by reference.
  ''' </summary>
  Private Sub HighlightListViewItem(ByVal index As Integer)
    SetChartDataColorToBlack()
    If index >= Me.listChartData.Items.Count Then Return
    If index < 0 Then Return
    Try
      For Each item As ListViewItem In Me.listChartData.Items
        Dim data = CType(item.Tag, DataPointItem)
        If data.GetSeries(Me.currentSelection) Is Me.WaterfallChart.CurrentlySelectedSeries Then
          item.ForeColor = Drawing.Color.Red
          For Each subItem As System.Windows.Forms.ListViewItem.ListViewSubItem In item.SubItems
            subItem.ForeColor = Drawing.Color.Red
          Next
          Exit For
        End If
      Next
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try

  End Sub

  Private Sub listChartData_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles listChartData.ItemCheck
    ' CheckedItems still reflects the state before this change. With one row checked, or none, an
    ' attempt to uncheck is turned back into Checked, so at least one test stays visible; with two
    ' or more the change goes through.
    If listChartData.CheckedItems.Count > 1 Then
    Else
      If e.NewValue = CheckState.Unchecked Then
        e.NewValue = CheckState.Checked
      End If
    End If
  End Sub

  ''' <summary>
  ''' Change the series to be enabled or disabled as it is set as checked/unchecked
  ''' </summary>
  Private Sub listChartData_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles listChartData.ItemChecked
    Try
      Dim item As ListViewItem = e.Item
      ' Rows without a Tag skip the series change but still take part in the index check below.
      If Not item.Tag Is Nothing Then
        Dim data = CType(item.Tag, DataPointItem)
        data.Enabled = item.Checked
        data.GetSeries(Me.currentSelection).Enabled = data.Enabled
      End If

      ' Compares the row's list position with the chart's series index; if the changed row is the
      ' highlighted one, the highlight moves on.
      Dim selectedIndex As Integer = Me.listChartData.Items.IndexOf(item)
      If selectedIndex = Me.WaterfallChart.CurrentSeriesIndex Then
        Me.MoveToNextSeries()
      End If
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub

  ''' <summary>
  ''' Sets the Text Color to black for all elements in Listview
  ''' </summary>
  Private Sub SetChartDataColorToBlack()
    For Each lvItem As ListViewItem In Me.listChartData.Items
      lvItem.ForeColor = Drawing.Color.Black
      For Each subItem As ListViewItem.ListViewSubItem In lvItem.SubItems
        subItem.ForeColor = Drawing.Color.Black
      Next
    Next
  End Sub

  ''' <summary>
  ''' Failures are reported through Debug.DisplayError and not rethrown, so the caller cannot tell
  ''' whether the image was written.
  ''' </summary>
  Public Sub SaveChartImage(ByVal imageStream As IO.Stream, ByVal format As System.Drawing.Imaging.ImageFormat)
    Try
      Me.WaterfallChart.SaveImage(imageStream, format)
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub

  Public Sub SaveChartImage(ByVal imageFileName As String, ByVal format As System.Drawing.Imaging.ImageFormat)
    Try
      Me.WaterfallChart.SaveImage(imageFileName, format)
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub

  Private Sub Phase1RadioButtonn_CheckedChanged(sender As Object, e As EventArgs) Handles Phase1RadioButton.CheckedChanged
    SwitchGraphDataToSeries(PhaseNumber.PhaseOne)
  End Sub

  Private Sub Phase2RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Phase2RadioButton.CheckedChanged
    SwitchGraphDataToSeries(PhaseNumber.PhaseTwo)
  End Sub

  Private Sub Phase3RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Phase3RadioButton.CheckedChanged
    SwitchGraphDataToSeries(PhaseNumber.PhaseThree)
  End Sub

  Private Sub SwitchGraphDataToSeries(ByVal name As PhaseNumber)
    Me.currentSelection = name
    ' Captured before DisableAllSeries so HighlightSeries can restore the same position once the
    ' new phase's series are enabled.
    Dim currentIndex = Me.WaterfallChart.CurrentSeriesIndex

    Me.WaterfallChart.DisableAllSeries()

    Dim maxValue As Double = 0
    Dim minValue As Double = 0

    ' Only the chosen phase's series are touched; the items' Enabled flags carry each row's
    ' checkbox state across phase changes.
    For Each dataPoint In dataPointList
      If dataPoint.Enabled Then
        Me.WaterfallChart.EnableSeries(dataPoint.GetSeries(name))

      Else
        Me.WaterfallChart.DisableSeries(dataPoint.GetSeries(name))
      End If
    Next

    Me.WaterfallChart.RefreshViewingBoundaries()
    Me.WaterfallChart.HighlightSeries(currentIndex)

  End Sub
  Private Sub PopulateScalarDataChart()
    Try
      Me.listChartData.Items.Clear()
      Me.WaterfallChart.ActiveSeries.Reverse()
      For Each dataPoint In Me.dataPointList
        Dim atd = dataPoint.ATD
        Dim listItem As ListViewItem = Me.listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
        ' A helper is built per test from that test's own data set, and each of the three subitems
        ' is read through it for the test's GMT time.
        Dim wff As New WaterfallFormHelper(atd.com.m_TestDataDataSet, Me.References.GetComponentRef("Alert Alarm"))
        listItem.SubItems.Add(wff.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 27))
        listItem.SubItems.Add(wff.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 47))
        listItem.SubItems.Add(wff.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 2))
        ' Tag must be set before Checked: setting Checked raises ItemChecked, which reads Tag to
        ' copy the state into Enabled and the series; because Enabled is True here, the rule in
        ' ItemCheck leaves the new value unchanged.
        listItem.Tag = dataPoint
        listItem.Checked = dataPoint.Enabled
      Next
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub


  ''' <summary>
  ''' Interior Class to characterize a datapoint with the three phases selected
  ''' </summary>
  Private Class DataPointItem
    ''' <summary>
    ''' The three series are created whatever happens below, so GetSeries returns a series for each
    ''' phase even when the calculation fails; such series stay empty but still get legend text.
    ''' </summary>
    Public Sub New(ByVal testData As ActiveTestData, ByVal references As ReferenceObjects)
      Me.refs = references
      Me.PhaseOne = New DataVisualization.Charting.Series
      Me.PhaseTwo = New DataVisualization.Charting.Series
      Me.PhaseThree = New DataVisualization.Charting.Series
      ' Link the point with the data
      Me.ATD = testData

      ' Calculate the data according to the passed in File Header
      Dim phaseData(1) As Double
      ' This calls the nested CalculateData (the power FFT, chart type 4), not the form's method
      ' of the same name.
      If CalculateData(testData, phaseData) Then
        ' Only the first quarter of the SampNum bins is plotted, and the Double quotient is
        ' converted to Integer. With SampNum 1024, max is 255 and the last index read is 255 * 3 +
        ' 2 = 767.
        Dim max As Integer = testData.power.SampNum / 4 - 1
        Dim serOne = New DataVisualization.Charting.Series
        Dim serTwo = New DataVisualization.Charting.Series
        Dim serThree = New DataVisualization.Charting.Series
        For j As Integer = 0 To max
          ' Bin j is at j * SampFreq / SampNum.
          Dim freq As Double = j * testData.power.SampFreq / testData.power.SampNum

          ' The buffer holds three values per bin, phases 1 to 3, in kW.
          Me.PhaseOne.Points.AddXY(freq, phaseData(j * 3))
          Me.PhaseTwo.Points.AddXY(freq, phaseData(j * 3 + 1))
          Me.PhaseThree.Points.AddXY(freq, phaseData(j * 3 + 2))
        Next
        ' Series start disabled; SwitchGraphDataToSeries later enables the ones for the chosen
        ' phase.
        SetSeriesProperties(Me.PhaseOne, testData)
        SetSeriesProperties(Me.PhaseTwo, testData)
        SetSeriesProperties(Me.PhaseThree, testData)
      End If

      Me.PhaseOne.LegendText = MultiLang.Translate("I1") + " " + testData.com.m_GMTDisplayTestDateTime
      Me.PhaseTwo.LegendText = MultiLang.Translate("I2") + " " + testData.com.m_GMTDisplayTestDateTime
      Me.PhaseThree.LegendText = MultiLang.Translate("I3") + " " + testData.com.m_GMTDisplayTestDateTime

    End Sub

    Private Function CalculateData(ByRef testData As ActiveTestData, ByRef displayData As Double()) As Boolean
      Dim pwr = New calculations.Power(Me.refs, testData)
      If pwr.Calc_pw_FFT Then
        ' displayData is ByRef, so this ReDim replaces the caller's two-element array; an upper
        ' bound of SampNum * 3 gives SampNum * 3 + 1 elements, e.g. 3073 for SampNum 1024.
        ReDim displayData(CType(testData.power.SampNum * 3, Integer))
        With testData.power
          ' Fills displayData in place from the adjusted raw samples and the test's phase setup;
          ' whether True is returned rests only on Calc_pw_FFT above.
          MfcLibrary.CalcPower(.m_AdjustedRawData, displayData, 4, .PhaseRotationSeq, .PhaseConfiguration,
                    .MissingCurrents, .PhaseAngle, .SampNum, .SampFreq, 0, .BelmemexTechTypeId, 1, Mode.Normal)
        End With
        Return True
      Else
        Return False
      End If
    End Function

    ''' <summary>
    ''' Any value outside the three phases falls through and returns Nothing.
    ''' </summary>
    Public Function GetSeries(ByVal name As PhaseNumber) As DataVisualization.Charting.Series
      Select Case name
        Case PhaseNumber.PhaseOne
          Return Me.PhaseOne
        Case PhaseNumber.PhaseTwo
          Return Me.PhaseTwo
        Case PhaseNumber.PhaseThree
          Return Me.PhaseThree
      End Select
    End Function

    Private Sub SetSeriesProperties(ByRef series As DataVisualization.Charting.Series, ByRef testData As ActiveTestData)
      series.Enabled = False
      series.Tag = testData
      series.ChartType = DataVisualization.Charting.SeriesChartType.FastLine
    End Sub
    Dim refs As ReferenceObjects
    Public ATD As ZenroLin.belmemex.emax.ActiveTestData
    Public PhaseOne As DataVisualization.Charting.Series
    Public PhaseTwo As DataVisualization.Charting.Series
    Public PhaseThree As DataVisualization.Charting.Series
    ''' <summary>
    ''' Starts True, so every test is shown and its row checked when the form first opens.
    ''' </summary>
    Public Enabled As Boolean = True

  End Class

  Private Sub OpenTestData()
    Try
      If Me.listChartData.SelectedItems.Count > 0 Then
        ' Tag holds the DataPointItem stored by PopulateScalarDataChart; only the first selected
        ' row is opened.
        Dim dataPoint As DataPointItem = Me.listChartData.SelectedItems(0).Tag
        ' Set on the test data before InitForms is built from it.
        dataPoint.ATD.com.controlDefTestName = "power"
        Dim initForm = New Global.Emax.belmemex.emax.InitForms(Me.References, dataPoint.ATD)
        Dim newForm = initForm.initFormPowerPowerFFT
        newForm.Show()
      End If
    Catch ex As Exception
      Debug.DisplayError(ex, "")
    End Try
  End Sub

  Private Sub listChartData_MouseClick(sender As Object, e As MouseEventArgs) Handles listChartData.MouseClick
    If e.Button = Windows.Forms.MouseButtons.Right Then
      ' A right-click selects the row under the cursor, so the menu's OpenTestData acts on it
      ' through SelectedItems.
      If listChartData.FocusedItem.Bounds.Contains(e.Location) Then
        Dim listItem As ListViewItem = listChartData.GetItemAt(e.X, e.Y)
        If Not listItem Is Nothing Then
          listItem.Selected = True
          ContextMenuStrip1.Show(listChartData, e.Location)
        End If
      End If
    End If
  End Sub

  Private Sub OpenTestDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click
    OpenTestData()
  End Sub

  Private Sub VoltageCurrentFFTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VoltageCurrentFFTToolStripMenuItem.Click
    ' Opens the voltage/current waterfall for the same list of tests.
    Dim frm As New VCFFTWaterfall(Me.References, Me.AtdList)
    frm.Show(False)
  End Sub
End Class
