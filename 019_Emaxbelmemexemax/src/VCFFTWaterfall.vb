' Shows a waterfall of current spectra (in dB against frequency) for a list of tests, one phase at
' a time, beside a list view of each test's date and three scalar values. Each test becomes a
' DataPointItem that computes its FFT once and holds one series per phase. The chart owns which
' series is highlighted, and the list view's red row is re-derived from it after every move. Each
' item's Enabled flag mirrors its list check box and decides which series a phase switch enables.
Imports belmemex
Imports belmemex.util
Imports ZenroLin.belmemex.emax
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging

Partial Public Class VCFFTWaterfall
    Inherits BelmemexForm

    ''' <summary>The phase whose spectra are on view.</summary>
    Private Enum PhaseNumber
        PhaseOne
        PhaseTwo
        PhaseThree
    End Enum

    ''' <summary>
    ''' Holds one test's three per-phase current spectra, built once in the constructor; if the FFT
    ''' cannot be computed, the three series stay empty.
    ''' </summary>
    Private Class DataPointItem
        Public Sub New(ByVal testData As ActiveTestData, references As ReferenceObjects)
            refs = references
            PhaseOne = New Series()
            PhaseTwo = New Series()
            PhaseThree = New Series()
            ATD = testData

            ' Only a placeholder: CalculateData takes it ByRef and ReDims it, so the caller sees
            ' the new, larger array.
            Dim displayData(1) As Double

            If CalculateData(testData, displayData) Then
                ' Upper loop bound, so SampNum/4 bins are plotted. With SampNum = 1024 and
                ' SampFreq = 5120, mindex runs 0..255, frequencies run 5..1280 Hz in 5 Hz steps,
                ' and the highest index read is 256*9+5 = 2309, within the bound of 4608 set in
                ' CalculateData.
                Dim arrayLength = CInt(testData.power.SampNum / 4 - 1)

                Dim seriesOne = New Series()
                Dim seriesTwo = New Series()
                Dim seriesThree = New Series()

                For mindex = 0 To arrayLength
                    ' Bin spacing is SampFreq/SampNum; the first bin (DC) is skipped.
                    Dim frequency = (mindex + 1) * testData.power.SampFreq / testData.power.SampNum
                    ' displayData holds nine values per bin (V1, I1, V2, I2, V3, I3, then the line
                    ' voltages); offsets 1, 3 and 5 are the phases' currents, shown in dB.
                    PhaseOne.Points.AddXY(frequency, VoltageCurrentConversion.ConvertToDecibelVC(displayData((mindex + 1) * 9 + 1), 20))
                    PhaseTwo.Points.AddXY(frequency, VoltageCurrentConversion.ConvertToDecibelVC(displayData((mindex + 1) * 9 + 3), 20))
                    PhaseThree.Points.AddXY(frequency, VoltageCurrentConversion.ConvertToDecibelVC(displayData((mindex + 1) * 9 + 5), 20))
                Next

                ' Only series with data get the test as Tag, the fast line type and an initial
                ' disabled state.
                SetSeriesProperties(PhaseOne, testData)
                SetSeriesProperties(PhaseTwo, testData)
                SetSeriesProperties(PhaseThree, testData)
            End If

            ' Legend text is set even when the calculation failed.
            PhaseOne.LegendText = MultiLang.Translate("I1") & " " & testData.com.m_GMTDisplayTestDateTime
            PhaseTwo.LegendText = MultiLang.Translate("I2") & " " & testData.com.m_GMTDisplayTestDateTime
            PhaseThree.LegendText = MultiLang.Translate("I3") & " " & testData.com.m_GMTDisplayTestDateTime
        End Sub
        ''' <summary>
        ''' Returns False without touching displayData when the voltage/current FFT step fails;
        ''' otherwise resizes displayData and has CalcPower fill it from the adjusted raw samples.
        ''' </summary>
        Private Function CalculateData(ByRef testData As ActiveTestData, ByRef displayData() As Double) As Boolean
            Dim power = New emax.calculations.Power(refs, testData)
            If power.Calc_vc_FFT Then
                ' Upper bound SampNum*9/2, giving room for nine values per bin over half the
                ' sample count.
                ReDim displayData(testData.power.SampNum * 9 / 2)
                With testData.power
                    MfcLibrary.CalcPower(.m_AdjustedRawData, displayData, 2, .PhaseRotationSeq, .PhaseConfiguration, .MissingCurrents, .PhaseAngle, .SampNum, .SampFreq, 0, .BelmemexTechTypeId, 1, ZenroLin.belmemex.emax.Mode.Group)
                End With
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Maps a phase to its series; the Nothing branch is reached by no PhaseNumber value.
        ''' </summary>
        Public Function GetSeries(ByVal name As PhaseNumber) As Series
            Select Case name
                Case PhaseNumber.PhaseOne
                    Return PhaseOne
                Case PhaseNumber.PhaseTwo
                    Return PhaseTwo
                Case PhaseNumber.PhaseThree
                    Return PhaseThree
            End Select
            Return Nothing
        End Function

        Private Sub SetSeriesProperties(ByRef series As Series, ByRef testData As ActiveTestData)
            ' Series start disabled; SwitchGraphDataToSeries enables the ones for the chosen
            ' phase.
            series.Enabled = False
            series.Tag = testData
            series.ChartType = SeriesChartType.FastLine
        End Sub
        Public PhaseOne As Series
        Public PhaseTwo As Series
        Public PhaseThree As Series
        Public ATD As ActiveTestData
        ''' <summary>
        ''' Mirrors the item's check box in listChartData; defaults to shown.
        ''' </summary>
        Public Enabled As Boolean = True
        Private refs As ReferenceObjects
    End Class

    ''' <summary>
    ''' Phase whose series are on the chart; the list view handlers use it to pick the series to
    ''' toggle or match.
    ''' </summary>
    Private currentSelection As PhaseNumber = PhaseNumber.PhaseOne
    Private dataPointList As New List(Of DataPointItem)

    Private Property TestDataList() As List(Of ActiveTestData)
    ''' <summary>
    ''' Data points are built before the controls exist; the calls after InitializeComponent depend
    ''' on that order.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, atdList As List(Of ActiveTestData))
        MyBase.New(references, True)

        TestDataList = atdList

        For Each atd In atdList
            dataPointList.Add(New DataPointItem(atd, references))
        Next

        InitializeComponent()
        Text = ActiveAsset.name
        ' Series must be in the chart before SwitchGraphDataToSeries can enable phase one, and the
        ' list must be filled before MoveToNextSeries can colour a row.
        AddSeriesDataToGraph()
        SwitchGraphDataToSeries(PhaseNumber.PhaseOne)
        PopulateScalarDataChart()
        MoveToNextSeries()
        DisableMovementButtonsIfSensible()
    End Sub

    Private Sub DisableMovementButtonsIfSensible()
        ' With a single test there is nothing to step through.
        If (TestDataList.Count = 1) Then
            btnNext.Enabled = False
            btnPrevious.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Every test contributes all three phase series, so the chart holds 3 × tests series, and only
    ''' one phase's set is enabled at a time.
    ''' </summary>
    Private Sub AddSeriesDataToGraph()
        For Each atdDataPoint In dataPointList
            WaterfallChart.AddSeries(atdDataPoint.PhaseOne, 0)
            WaterfallChart.AddSeries(atdDataPoint.PhaseTwo, 0)
            WaterfallChart.AddSeries(atdDataPoint.PhaseThree, 0)
        Next
        WaterfallChart.SetAxisYTitle(MultiLang.Translate("Current (dB)"))
        WaterfallChart.SetAxisXTitle(MultiLang.Translate("Frequency (Hz)"))
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        MoveToNextSeries()
    End Sub

    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        MoveToPreviousSeries()
    End Sub
    ''' <summary>
    ''' The chart moves its own highlight; the list view is then recoloured to match the chart's new
    ''' index.
    ''' </summary>
    Private Sub MoveToPreviousSeries()
        WaterfallChart.HighlightNextSeries()
        HighlightListViewItem(WaterfallChart.CurrentSeriesIndex)
    End Sub

    Private Sub MoveToNextSeries()
        WaterfallChart.HighlightPreviousSeries()
        HighlightListViewItem(WaterfallChart.CurrentSeriesIndex)
    End Sub

    ''' <summary>
    ''' Resets every row to black, then colours red the row whose series for the current phase is
    ''' the chart's selected series. The index is used only as a bounds check, so an out-of-range
    ''' index leaves all rows black.
    ''' </summary>
    Private Sub HighlightListViewItem(index As Integer)
        SetChartDataColorToBlack()
        If index < listChartData.Items.Count AndAlso Not index < 0 Then
            Try
                For Each item As ListViewItem In listChartData.Items
                    Dim atdDataPoint As DataPointItem = item.Tag
                    ' Reference comparison: the row is matched by series object, not by position.
                    If Not atdDataPoint.GetSeries(currentSelection) Is WaterfallChart.CurrentlySelectedSeries Then Continue For
                    item.ForeColor = Color.Red
                    For Each lvi As ListViewItem.ListViewSubItem In item.SubItems
                        lvi.ForeColor = Color.Red
                    Next
                    Exit For
                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps at least one row checked: when at most one row is checked, an attempt to uncheck is
    ''' turned back to checked; with two or more checked the change goes through.
    ''' </summary>
    Private Sub listChartData_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles listChartData.ItemCheck
        If listChartData.CheckedItems.Count > 1 Then Return
        If e.NewValue = CheckState.Unchecked Then
            e.NewValue = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' Updates the data point's flag and the current phase's series only; the other phases pick up
    ''' the flag at the next phase switch.
    ''' </summary>
    Private Sub listChartData_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles listChartData.ItemChecked
        Try
            Dim listItem = e.Item
            If listItem.Tag IsNot Nothing Then
                Dim atdDataPoint As DataPointItem = listItem.Tag
                atdDataPoint.Enabled = listItem.Checked
                atdDataPoint.GetSeries(currentSelection).Enabled = atdDataPoint.Enabled
            End If
            ' If the toggled row is the chart's current index, the highlight is moved on.
            If listChartData.Items.IndexOf(listItem) = WaterfallChart.CurrentSeriesIndex Then
                MoveToNextSeries()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub SetChartDataColorToBlack()
        For Each item As ListViewItem In listChartData.Items
            item.ForeColor = Color.Black
            For Each lvi As ListViewItem.ListViewSubItem In item.SubItems
                lvi.ForeColor = Color.Black
            Next
        Next
    End Sub
    ''' <summary>
    ''' Failures are shown through Debug.DisplayError and not rethrown, so callers get no error
    ''' signal; the file-name overload below behaves the same.
    ''' </summary>
    Public Sub SaveChartImage(imageStream As IO.Stream, format As ImageFormat)
        Try
            WaterfallChart.SaveImage(imageStream, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub SaveChartImage(imageFileName As String, format As ImageFormat)
        Try
            WaterfallChart.SaveImage(imageFileName, format)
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

    ''' <summary>
    ''' Remembers the highlighted index, disables every series, then enables only the chosen phase's
    ''' series for data points whose flag is set. It restores the highlight by index, not by series.
    ''' </summary>
    Private Sub SwitchGraphDataToSeries(name As PhaseNumber)
        currentSelection = name
        Dim currentSeriesIndex = WaterfallChart.CurrentSeriesIndex
        WaterfallChart.DisableAllSeries()
        Dim breadth As Double = 0
        Dim depth As Double = 0
        For Each atdDataPoint In dataPointList
            If atdDataPoint.Enabled Then
                WaterfallChart.EnableSeries(atdDataPoint.GetSeries(name))
            Else
                WaterfallChart.DisableSeries(atdDataPoint.GetSeries(name))
            End If
        Next
        ' Boundaries are refreshed after enabling, so they cover the newly enabled set.
        WaterfallChart.RefreshViewingBoundaries()
        WaterfallChart.HighlightSeries(currentSeriesIndex)
    End Sub
    ''' <summary>
    ''' Rebuilds the list view from dataPointList in order, tagging each row with its data point so
    ''' handlers can get back to the series and test.
    ''' </summary>
    Private Sub PopulateScalarDataChart()
        Try
            listChartData.Items.Clear()
            WaterfallChart.ActiveSeries.Reverse()
            For Each atdPoint In dataPointList
                Dim atd = atdPoint.ATD
                Dim listViewItem As ListViewItem = listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
                Dim dataSet = atd.com.m_TestDataDataSet
                Dim dataSetHelper As New WaterfallFormHelper(dataSet, References.GetComponentRef("Alert Alarm"))
                ' Each of the three columns is looked up by the test's timestamp with a different
                ' numeric id.
                listViewItem.SubItems.Add(dataSetHelper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 19))
                listViewItem.SubItems.Add(dataSetHelper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 81))
                listViewItem.SubItems.Add(dataSetHelper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 82))
                listViewItem.Tag = atdPoint
                ' Checks the row to match the data point's Enabled flag.
                listViewItem.Checked = atdPoint.Enabled
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#Region "Open Associated Forms"
#Region "Open Files"
    Private Sub OpenTestData()
        Try
            ' Only the first selected row is opened.
            If (listChartData.SelectedItems.Count > 0) Then
                Dim item = listChartData.SelectedItems(0)
                Dim dataPoint As DataPointItem = item.Tag
                OpenDataFormForTest(dataPoint.ATD)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub OpenDataFormForTest(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData)
        ' Sets the test name on the shared test object before the form is built from it.
        atd.com.controlDefTestName = "power"
        Dim formPower As New InitForms(References, atd)
        Dim FormPowerVCFFT As FormVCFFT = formPower.initFormPowerVCFFT()
        FormPowerVCFFT.Show()
    End Sub
#End Region

#Region "Right Click Menu"
    Private Sub listChartData_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles listChartData.MouseClick
        If e.Button = MouseButtons.Right Then
            ' The menu opens only when the right-click lands inside the focused row, and that row
            ' is selected first so OpenTestData acts on it.
            If listChartData.FocusedItem IsNot Nothing AndAlso listChartData.FocusedItem.Bounds.Contains(e.Location) = True Then
                Dim eventListView = listChartData.GetItemAt(e.X, e.Y)
                If Not eventListView Is Nothing Then
                    eventListView.Selected = True
                    ContextMenuStrip1.Show(listChartData, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub OpenTestDataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click
        OpenTestData()
    End Sub
#End Region
#End Region

    Private Sub VoltageCurrentFFTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VoltageCurrentFFTToolStripMenuItem.Click
        ' Opens a second waterfall form over the same test list.
        Dim current As New PowerFFTWaterfall(References, TestDataList)
        current.Show(False)
    End Sub
End Class
