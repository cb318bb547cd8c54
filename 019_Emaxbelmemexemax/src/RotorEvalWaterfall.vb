' Shows a waterfall chart of three-channel current spectra, with one trace per test for each
' channel, beside a checkable list of the tests. The constructor turns each test's interleaved raw
' data into three chart series held by a DataPointItem, adds every series to the chart, shows
' channel one, fills the list and then moves the highlight. List rows, dataPointList and the
' chart's series positions are kept in the same order, so the chart's CurrentSeriesIndex is used
' directly as a list row index. currentSelection records the channel on show, and each
' DataPointItem's Enabled flag carries its test's check state from one channel to another.
Imports ZenroLin.belmemex.emax

Public Class RotorEvalWaterfall
    Inherits Global.belmemex.util.BelmemexForm
    ''' <summary>
    ''' Holds one test and its three channel spectra, so a list row can reach whichever series
    ''' belongs to the current channel.
    ''' </summary>
    Private Class DataPointItem
        Public Sub New(ByVal activeTest As ActiveTestData)
            ATD = activeTest
            ' m_chartRawData interleaves the three channels per frequency bin. For a 300-element
            ' array, UBound is 299, 299/3 - 1 is about 98.67, and CInt rounds that to 99, so the
            ' loop covers bins 0 to 99 and reads up to index 299.
            Dim dCount = UBound(activeTest.RotEval.m_chartRawData) / 3 - 1
            Dim dPoint As New System.Windows.Forms.DataVisualization.Charting.Series
            Dim dFreq As Double
            For dhi As Integer = 0 To CInt(dCount)
                ' The bin spacing is SampFreq/SampNum; for example, 1000 samples at 5000 Hz put
                ' bin 10 at 50 Hz.
                dFreq = dhi * (activeTest.RotEval.SampFreq / activeTest.RotEval.SampNum)
                CurrentOne.Points.AddXY(dFreq, activeTest.RotEval.m_chartRawData(dhi * 3 + 0))
                CurrentTwo.Points.AddXY(dFreq, activeTest.RotEval.m_chartRawData(dhi * 3 + 1))
                CurrentThree.Points.AddXY(dFreq, activeTest.RotEval.m_chartRawData(dhi * 3 + 2))
            Next dhi
            ' Series start disabled, and SwitchGraphDataToSeries later enables only the chosen
            ' channel. The test is stored in Tag so a series can be traced back to its test.
            SetSeriesProperties(CurrentOne, activeTest)
            SetSeriesProperties(CurrentTwo, activeTest)
            SetSeriesProperties(CurrentThree, activeTest)

            ' The legend pairs the translated channel label with the test's display date and time,
            ' so traces from different tests can be told apart.
            CurrentOne.LegendText = Global.belmemex.util.MultiLang.Translate("I1") & " " & activeTest.com.m_GMTDisplayTestDateTime
            CurrentTwo.LegendText = Global.belmemex.util.MultiLang.Translate("I2") & " " & activeTest.com.m_GMTDisplayTestDateTime
            CurrentThree.LegendText = Global.belmemex.util.MultiLang.Translate("I3") & " " & activeTest.com.m_GMTDisplayTestDateTime
        End Sub
        Public Function GetSeries(ByVal name As CurrentChannel) As System.Windows.Forms.DataVisualization.Charting.Series
            Select Case name
                Case CurrentChannel.CurrentOne
                    Return Me.CurrentOne
                Case CurrentChannel.CurrentTwo
                    Return Me.CurrentTwo
                Case CurrentChannel.CurrentThree
                    Return Me.CurrentThree
            End Select
            ' Reached only for a value outside the three enum members.
            Return Nothing
        End Function
        Private Sub SetSeriesProperties(ByRef series As System.Windows.Forms.DataVisualization.Charting.Series, ByRef testData As ActiveTestData)
            series.Enabled = False
            series.Tag = testData
            series.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        End Sub
        ''' <summary>
        ''' Mirrors the list row's check box. It applies to all three channels, not only the series
        ''' shown when it changed.
        ''' </summary>
        Public Enabled As Boolean = True
        Public ATD As ActiveTestData
        Public CurrentOne As New System.Windows.Forms.DataVisualization.Charting.Series
        Public CurrentTwo As New System.Windows.Forms.DataVisualization.Charting.Series
        Public CurrentThree As New System.Windows.Forms.DataVisualization.Charting.Series
    End Class
    Private _AtdList As List(Of ActiveTestData)
    Private Property AtdList() As List(Of ActiveTestData)
        Get
            Return _AtdList
        End Get
        Set(value As List(Of ActiveTestData))
            _AtdList = value
        End Set
    End Property
    ''' <summary>
    ''' The DataPointItems are built before InitializeComponent, and the chart and list calls come
    ''' after it because they need the designer controls.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, testDataList As List(Of ActiveTestData))
        MyBase.New(references, True)
        dataPointList = New List(Of DataPointItem)
        Me.AtdList = testDataList
        For Each atd In testDataList
            dataPointList.Add(New DataPointItem(atd))
        Next atd
        InitializeComponent()
        Me.Text = ActiveAsset.name
        AddSeriesDataToGraph()
        SwitchGraphDataToSeries(CurrentChannel.CurrentOne)
        PopulateScalarDataChart()
        ' Sets the initial highlight and colours the matching list row.
        MoveToNextSeries()
    End Sub
    Private Enum CurrentChannel
        CurrentOne
        CurrentTwo
        CurrentThree
    End Enum
    Private dataPointList As List(Of DataPointItem)
    Private currentSelection As CurrentChannel = CurrentChannel.CurrentOne
    Private Sub AddSeriesDataToGraph()
        For Each point In dataPointList
            ' Every channel's series is added once here. Switching channels afterwards only
            ' enables and disables series and never adds them again.
            Me.WaterfallChart.AddSeries(point.CurrentOne, 0)
            Me.WaterfallChart.AddSeries(point.CurrentTwo, 0)
            Me.WaterfallChart.AddSeries(point.CurrentThree, 0)
        Next point
        Me.WaterfallChart.SetAxisYTitle(Global.belmemex.util.MultiLang.Translate("Amplitude (dB)"))
        Me.WaterfallChart.SetAxisXTitle(Global.belmemex.util.MultiLang.Translate("Frequency (Hz)"))
        ' The "f0" format shows axis labels with no decimal places.
        Me.WaterfallChart.AxisY.LabelStyle.Format = "f0"
        Me.WaterfallChart.AxisX.LabelStyle.Format = "f0"
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        MoveToNextSeries()
    End Sub
    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        MoveToPreviousSeries()
    End Sub
    Private Sub MoveToPreviousSeries()
        ' The Previous button calls the chart's HighlightNextSeries and the Next path calls
        ' HighlightPreviousSeries. Both then recolour the list to match the chart's new selection.
        Me.WaterfallChart.HighlightNextSeries()
        HighlightListViewItem(Me.WaterfallChart.CurrentSeriesIndex)
    End Sub
    Private Sub MoveToNextSeries()
        Me.WaterfallChart.HighlightPreviousSeries()
        HighlightListViewItem(Me.WaterfallChart.CurrentSeriesIndex)
    End Sub
    Private Sub HighlightListViewItem(ByVal index As Integer)
        SetChartDataColorToBlack()
        ' The index only guards the range. The row is found by comparing series references, not by
        ' position.
        If index >= listChartData.Items.Count Then Exit Sub
        If index < 0 Then Exit Sub
        Try
            For Each item As ListViewItem In listChartData.Items
                Dim dpItem As DataPointItem = DirectCast(item.Tag, DataPointItem)
                ' A row matches when its series for the current channel is the same object that
                ' the chart has selected.
                If dpItem.GetSeries(currentSelection) Is Me.WaterfallChart.CurrentlySelectedSeries Then
                    item.ForeColor = Drawing.Color.Red
                    For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                        subItem.ForeColor = Drawing.Color.Red
                    Next subItem
                    Exit For
                End If
            Next item
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub listChartData_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles listChartData.ItemCheck
        ' CheckedItems still holds the state from before this change. With one or no rows checked,
        ' an uncheck is turned back into a check, so at least one test always stays visible.
        If listChartData.CheckedItems.Count > 1 Then
            'do nothing
        Else
            If e.NewValue = CheckState.Unchecked Then
                e.NewValue = CheckState.Checked
            End If
        End If
    End Sub

    Private Sub listChartData_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles listChartData.ItemChecked
        Try
            Dim item As ListViewItem = e.Item
            If Not item.Tag Is Nothing Then
                Dim dpItem As DataPointItem = DirectCast(item.Tag, DataPointItem)
                dpItem.Enabled = item.Checked
                ' Only the current channel's series is updated here. The other channels pick up
                ' dpItem.Enabled the next time SwitchGraphDataToSeries runs.
                dpItem.GetSeries(currentSelection).Enabled = dpItem.Enabled
            End If
            ' If the highlighted trace was toggled, the highlight moves on so it does not stay on
            ' a trace that may now be hidden.
            If listChartData.Items.IndexOf(item) = Me.WaterfallChart.CurrentSeriesIndex Then
                MoveToNextSeries()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub SetChartDataColorToBlack()
        For Each item As ListViewItem In listChartData.Items
            item.ForeColor = Drawing.Color.Black
            For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                subItem.ForeColor = Drawing.Color.Black
            Next subItem
        Next item
    End Sub
    Public Sub SaveChartImage(ByVal imageStream As IO.Stream, ByVal format As Drawing.Imaging.ImageFormat)
        Try
            ' Errors from saving are reported through Debug.DisplayError and are not passed back
            ' to the caller.
            Me.WaterfallChart.SaveImage(imageStream, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Public Sub SaveChartImage(ByVal imageFileName As String, ByVal format As Drawing.Imaging.ImageFormat)
        Try
            Me.WaterfallChart.SaveImage(imageFileName, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub Current1RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Current1RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentOne)
    End Sub
    Private Sub Current2RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Current2RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentTwo)
    End Sub
    Private Sub Current3RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Current3RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentThree)
    End Sub
    Private Sub SwitchGraphDataToSeries(ByVal name As CurrentChannel)
        currentSelection = name
        ' The position is captured before the series are disabled and is restored at the end, so
        ' the same test stays highlighted after a channel switch.
        Dim currentlySelected As Integer = Me.WaterfallChart.CurrentSeriesIndex
        Me.WaterfallChart.DisableAllSeries()
        Dim minX As Double = 0
        Dim maxX As Double = 0
        For Each dpItem In dataPointList
            If dpItem.Enabled Then
                Me.WaterfallChart.EnableSeries(dpItem.GetSeries(name))
            Else
                Me.WaterfallChart.DisableSeries(dpItem.GetSeries(name))
            End If
        Next dpItem
        ' Boundaries are recomputed after enabling, so the axes fit only the traces that are now
        ' shown.
        Me.WaterfallChart.RefreshViewingBoundaries()
        Me.WaterfallChart.HighlightSeries(currentlySelected)
    End Sub
    Private Sub PopulateScalarDataChart()
        Try
            listChartData.Items.Clear()
            ' Reverses the chart's ActiveSeries collection before the rows are built.
            Me.WaterfallChart.ActiveSeries.Reverse()
            For Each dp In dataPointList
                Dim atd As ActiveTestData = dp.ATD
                Dim item As ListViewItem = listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
                ' A helper is built for each test from that test's data set and the "Alert Alarm"
                ' component reference.
                Dim dataHelper As New WaterfallFormHelper(atd.com.m_TestDataDataSet, References.GetComponentRef("Alert Alarm"))
                item.SubItems.Add(dataHelper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 31)) 'maxAmpTypeId
                item.SubItems.Add(dataHelper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 64)) 'maxAmpFreqTypeId
                ' Tag must be set before Checked, because setting Checked raises ItemChecked, and
                ' that handler reads the DataPointItem from Tag.
                item.Tag = dp
                item.Checked = dp.Enabled
            Next dp
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub btnFifthHarmonic_Click(sender As Object, e As EventArgs) Handles btnFifthHarmonic.Click
        Try
            ' Uses the chart's current index as a list row index. An index outside the list
            ' throws, and the catch block reports it.
            Dim dpItem As DataPointItem = DirectCast(listChartData.Items(Me.WaterfallChart.CurrentSeriesIndex).Tag, DataPointItem)
            Dim atd As ActiveTestData = dpItem.ATD
            ' Five times the spectrum's first maximum-amplitude frequency; for example, 60 Hz
            ' gives a focus point of 300 Hz.
            Dim frequency As Single = atd.RotEval.Spec.MaxAmpFreq1_Spectrum * 5
            Me.WaterfallChart.FocusOnXPoint(Convert.ToDouble(frequency))

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub OpenTestData()
        Try
            If listChartData.SelectedItems.Count > 0 Then
                ' Only the first selected row is opened.
                Dim dpItem As DataPointItem = DirectCast(listChartData.SelectedItems(0).Tag, DataPointItem)
                OpenDataFormForTest(dpItem.ATD)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub OpenDataFormForTest(ByVal atd As ActiveTestData)
        Dim form As belmemex.emax.FormCurrentSpectrum
        ' The test name is set on the test data before InitForms builds the spectrum form from it.
        atd.com.controlDefTestName = "rotorevaluation"
        form = New InitForms(References, atd).initFormRotEvalSpectrum()
        ' The form is shown without blocking this window.
        form.Show()
    End Sub
    Private Sub listChartData_MouseClick(sender As Object, e As MouseEventArgs) Handles listChartData.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu opens only when the right click lands inside the focused row; that row is
            ' then selected so the menu acts on it.
            If listChartData.FocusedItem.Bounds.Contains(e.Location) = True Then
                Dim lv As ListViewItem = listChartData.GetItemAt(e.X, e.Y)
                If lv IsNot Nothing Then
                    lv.Selected = True
                    ContextMenuStrip1.Show(listChartData, e.Location)
                End If
            End If
        End If

    End Sub
    Private Sub OpenTestDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click
        OpenTestData()
    End Sub
End Class
