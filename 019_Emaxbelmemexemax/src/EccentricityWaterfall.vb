Imports belmemex.util
Imports ZenroLin.belmemex.emax
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' One DataPointItem is kept per test run, in the order of atdList, and list view row i is tagged
''' with dataPointList(i). Only one current channel is shown at a time; the other two series of
''' every run stay disabled.
''' </summary>
Public Class EccentricityWaterfall
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' List of graph points
    ''' </summary>
    Dim dataPointList As New List(Of DataPointItem)

    ''' <summary>
    ''' Encapsulate all three current series
    ''' </summary>
    Private Class DataPointItem
        ''' <summary>
        ''' Construct a DataPointItem instance
        ''' </summary>
        Public Sub New(testData As ActiveTestData)
            ATD = testData
            ' Upper bound for the point loop below. For example, an upper bound of 1200 gives 1200
            ' / 3 - 1 = 399, so columns 0 to 399 of m_xPointData are read. A fractional result is
            ' rounded to the nearest Integer when it becomes the bound of the Integer loop.
            Dim numPoints As Double = (UBound(testData.eccen.m_chartRawData) / 3) - 1
            Dim cs As New Series
            Dim time As Double
            For II As Integer = 0 To numPoints
                'Populate x and y data
                time = testData.eccen.m_xPointData(0, II)
                ' Row 0 holds the x value shared by all three currents, and rows 1 to 3 hold the
                ' values of each current.
                CurrentOne.Points.AddXY(time, testData.eccen.m_xPointData(1, II))
                CurrentTwo.Points.AddXY(time, testData.eccen.m_xPointData(2, II))
                CurrentThree.Points.AddXY(time, testData.eccen.m_xPointData(3, II))
            Next
            ' Every series starts disabled. SwitchGraphDataToSeries enables only the selected
            ' channel of each enabled run.
            SetSeriesProperties(CurrentOne, testData)
            SetSeriesProperties(CurrentTwo, testData)
            SetSeriesProperties(CurrentThree, testData)

            CurrentOne.LegendText = $"{MultiLang.Translate("I1")} {testData.com.m_GMTDisplayTestDateTime}"
            CurrentTwo.LegendText = $"{MultiLang.Translate("I2")} {testData.com.m_GMTDisplayTestDateTime}"
            CurrentThree.LegendText = $"{MultiLang.Translate("I3")} {testData.com.m_GMTDisplayTestDateTime}"
        End Sub
        ''' <summary>
        ''' Get the series for the given current channel
        ''' </summary>
        Public Function GetSeries(channel As CurrentChannel) As Series
            ' All three enum values are covered, so this never returns Nothing while the enum
            ' keeps these members.
            Dim returnSeries As Series
            Select Case channel
                Case CurrentChannel.CurrentOne
                    returnSeries = CurrentOne
                Case CurrentChannel.CurrentTwo
                    returnSeries = CurrentTwo
                Case CurrentChannel.CurrentThree
                    returnSeries = CurrentThree
            End Select
            Return returnSeries
        End Function
        ''' <summary>
        ''' Set the series properties for when the current is being represented
        ''' </summary>
        Private Sub SetSeriesProperties(ByRef chartSeries As Series, ByRef testData As ActiveTestData)
            chartSeries.Enabled = False
            chartSeries.Tag = testData
            chartSeries.ChartType = SeriesChartType.FastLine
        End Sub
        ''' <summary>
        ''' Get or set the flag indicating if the series is enabled
        ''' </summary>
        Public Property Enabled As Boolean = True
        ''' <summary>
        ''' Get or set the atd
        ''' </summary>
        Public Property ATD As ActiveTestData
        ''' <summary>
        ''' Get or set the series associated with the first current
        ''' </summary>
        Public Property CurrentOne As New Series
        ''' <summary>
        ''' Get or set the series associated with the second current
        ''' </summary>
        Public Property CurrentTwo As New Series
        ''' <summary>
        ''' Get or set the series associated with the third current
        ''' </summary>
        Public Property CurrentThree As New Series
    End Class

    ''' <summary>
    ''' Construct an EccentricityWaterfall instance
    ''' </summary>
    Public Sub New(ByRef formReferences As ReferenceObjects, ByVal atdList As List(Of ActiveTestData))
        ' The data point list is built before InitializeComponent, but the chart calls must wait
        ' until after it because WaterfallChart exists only then. The steps that follow depend on
        ' each other. Series are added, then channel one is enabled, then the list rows and their
        ' tags are created, and only then can a row be highlighted, since highlighting reads the
        ' tags.
        MyBase.New(formReferences, True)
        'populate the data point list
        TestDataList = atdList
        For Each atd In atdList
            dataPointList.Add(New DataPointItem(atd))
        Next
        ' This call is required by the designer.
        InitializeComponent()
        Me.Text = ActiveAsset.name
        ' Add any initialization after the InitializeComponent() call.
        AddSeriesDataToGraph()
        'The initial default series to display on the chart is the Current Channel series
        SwitchGraphDataToSeries(EccentricityWaterfall.CurrentChannel.CurrentOne)
        PopulateScalarDataChart()
        MoveToNextSeries()
    End Sub

#Region "Graph Series Population Events"
    ''' <summary>
    ''' Adds series to the graph for each time the eccentricity Test data has been collected.
    ''' </summary>
    ''' <remarks>
    ''' The series collection is controled and maintained by the WaterfallChart class.
    ''' </remarks>
    Private Sub AddSeriesDataToGraph()
        For Each item In dataPointList
            ' All three channel series of every run are added once here. Switching channels only
            ' toggles them and never adds or removes them.
            WaterfallChart.AddSeries(item.CurrentOne, 0)
            WaterfallChart.AddSeries(item.CurrentTwo, 0)
            WaterfallChart.AddSeries(item.CurrentThree, 0)
        Next
        WaterfallChart.SetAxisYTitle(MultiLang.Translate("Amplitude (dB)"))
        WaterfallChart.SetAxisXTitle(MultiLang.Translate("Frequency (Hz)"))
        ' Labels are shown as whole numbers, so 59.7 appears as "60".
        WaterfallChart.AxisY.LabelStyle.Format = "f0"
        WaterfallChart.AxisX.LabelStyle.Format = "f0"
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        MoveToNextSeries()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        MoveToPreviousSeries()
    End Sub

    Private Sub MoveToPreviousSeries()
        WaterfallChart.HighlightNextSeries()
        HighlightListViewItem(WaterfallChart.CurrentSeriesIndex)
    End Sub
    Private Sub MoveToNextSeries()
        WaterfallChart.HighlightPreviousSeries()
        HighlightListViewItem(WaterfallChart.CurrentSeriesIndex)
    End Sub
    Private Sub HighlightListViewItem(ByVal index As Integer)
        'Unselect all list view items.
        Call SetChartDataColorToBlack()

        'Skip highlighting the display if trying to go beyond the current available list
        If index >= listChartData.Items.Count _
            OrElse index < 0 Then Return

        'Highlight the ListViewItem that is the focus of the display
        Try
            For Each lvItem As ListViewItem In listChartData.Items
                Dim dataPoint = CType(lvItem.Tag, DataPointItem)
                ' The row is matched by series identity, not by position. The index is only used
                ' for the range check above.
                If dataPoint.GetSeries(currentSelection) Is WaterfallChart.CurrentlySelectedSeries Then
                    lvItem.ForeColor = Color.Red
                    For Each subItem As ListViewItem.ListViewSubItem In lvItem.SubItems
                        subItem.ForeColor = Color.Red
                    Next
                    Exit For
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub listChartData_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles listChartData.ItemCheck
        ' ItemCheck fires before the state changes, so CheckedItems still holds the old set.
        ' Refusing to uncheck the last checked row keeps at least one run on the chart.
        If listChartData.CheckedItems.Count <= 1 Then
            If e.NewValue = CheckState.Unchecked Then
                e.NewValue = CheckState.Checked
            End If
        End If
    End Sub
    Private Sub listChartData_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles listChartData.ItemChecked
        Try
            Dim listItem = e.Item
            ' Rows without a tag are skipped.
            If listItem.Tag IsNot Nothing Then
                Dim dataPoint As DataPointItem = listItem.Tag
                dataPoint.Enabled = listItem.Checked
                ' Only the series of the current channel is toggled here. The other channels pick
                ' up Enabled on the next SwitchGraphDataToSeries.
                dataPoint.GetSeries(currentSelection).Enabled = dataPoint.Enabled
            End If

            'Move to next series if this item is the one currently highlighted
            If listChartData.Items.IndexOf(listItem) = WaterfallChart.CurrentSeriesIndex Then
                MoveToNextSeries()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub SetChartDataColorToBlack()
        'Unhighlight all the sub items on the listview
        For Each lvItem As ListViewItem In listChartData.Items
            lvItem.ForeColor = Color.Black
            For Each subItem As ListViewItem.ListViewSubItem In lvItem.SubItems
                subItem.ForeColor = Color.Black
            Next
        Next
    End Sub
#End Region

#Region "Image Handling"
    ''' <summary>
    ''' Produce bitmap file describing current contents of graph
    ''' </summary>
    ''' <param name="imageStream">Stream to write the image to</param>
    Public Sub SaveChartImage(imageStream As Stream, format As ImageFormat)
        ' Failures are reported through Debug.DisplayError and are not thrown to the caller.
        Try
            WaterfallChart.SaveImage(imageStream, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Produce bitmap file describing current contents of graph
    ''' </summary>
    ''' <param name="imageFileName">File to write the image to</param>
    Public Sub SaveChartImage(imageFileName As String, format As ImageFormat)
        Try
            WaterfallChart.SaveImage(imageFileName, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
#End Region

#Region "datachart data selectors"
    ''' <summary>
    ''' The current channel that is graphed on the chart
    ''' </summary>
    Dim currentSelection As CurrentChannel = CurrentChannel.CurrentOne

    ''' <summary>
    ''' The waterfall form can plot the current channels of a particular motor
    ''' </summary>
    Private Enum CurrentChannel
        CurrentOne
        CurrentTwo
        CurrentThree
    End Enum
    ''' <summary>
    ''' Switch all the current flags of all the motors
    ''' </summary>
    Private Sub Current1RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Current1RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentOne)
    End Sub
    ''' <summary>
    ''' Switch all the current flags of all the motors
    ''' </summary>
    Private Sub Current2RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Current2RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentTwo)
    End Sub
    ''' <summary>
    ''' Switch all the current flags of all the motors
    ''' </summary>
    Private Sub Current3RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Current3RadioButton.CheckedChanged
        SwitchGraphDataToSeries(CurrentChannel.CurrentThree)
    End Sub
    ''' <summary>
    ''' Toggle the flags of the series to display the selected current series
    ''' </summary>
    Private Sub SwitchGraphDataToSeries(ByVal channel As CurrentChannel)
        ' The channel is stored first, so the check and highlight handlers use the new channel
        ' afterwards.
        currentSelection = channel
        ' The index is captured before the series are disabled, so the same run position can be
        ' highlighted again after the switch.
        Dim currentlySelectedSeries = WaterfallChart.CurrentSeriesIndex

        WaterfallChart.DisableAllSeries()

        Dim maxX As Double = 0.0
        Dim maxY As Double = 0.0

        For Each point In dataPointList
            If point.Enabled Then
                WaterfallChart.EnableSeries(point.GetSeries(channel))
            Else
                WaterfallChart.DisableSeries(point.GetSeries(channel))
            End If
        Next
        'Set the viewing boundaries to the max size
        WaterfallChart.RefreshViewingBoundaries()

        'Highlight the current viewing series
        WaterfallChart.HighlightSeries(currentlySelectedSeries)
    End Sub
#End Region

#Region "user interface/controls"
    ''' <summary>
    ''' Define the check state of chart data
    ''' </summary>
    Private Sub PopulateScalarDataChart()
        Try
            ' This also removes the rows that the designer loaded from resources.
            listChartData.Items.Clear()

            'Reverse the series items so they show up on the control in the correct index.
            WaterfallChart.ActiveSeries.Reverse()

            For Each item In dataPointList
                Dim atd As ActiveTestData = item.ATD
                'Populate the chart data with time of test
                Dim lvItem As ListViewItem = listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
                Dim testDataSet As DataSet = atd.com.m_TestDataDataSet
                Dim alertAlarm As Object = References.GetComponentRef("Alert Alarm")
                Dim helper As New WaterfallFormHelper(testDataSet, alertAlarm)
                ' The speed is shown with at most two decimals, so 1799.456 shows as "1799.46". A
                ' speed of 0 shows as an empty cell under this format.
                lvItem.SubItems.Add(CStr(atd.eccen.EccenFreq))
                lvItem.SubItems.Add(atd.eccen.Speed.ToString("#.##"))
                ' The tag is set before Checked because setting Checked raises ItemChecked, and
                ' that handler reads the tag.
                lvItem.Tag = item
                lvItem.Checked = item.Enabled
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' List of test data shown on the form
    ''' </summary>
    Private Property TestDataList As List(Of ActiveTestData)

#Region "user opens selected test data for collected time"
    ''' <summary>
    ''' Execute the selection of the open file event
    ''' </summary>
    Private Sub OpenTestData()
        Try
            'Retrieve the data for the first selected item
            If listChartData.SelectedItems.Count > 0 Then
                'Get the datapoint asociated with the selected listview item
                Dim dataPoint As DataPointItem = listChartData.SelectedItems.Item(0).Tag

                'Get the active testdata associated with the datapoint
                Dim atd As ActiveTestData = dataPoint.ATD
                ' This value is set on the same ActiveTestData object that the data point and
                ' TestDataList hold, so the change stays on that object after the spectrum form is
                ' built.
                atd.com.controlDefTestName = "eccentricity"

                'Initialize the eccentricity spectrum form
                Dim eccenSpec As FormEccenSpectrum
                With New InitForms(References, atd)
                    eccenSpec = .initFormEccenSpectrum()
                End With

                'Show the eccenSpec form
                eccenSpec.Show()

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub listChartData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listChartData.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu opens only when the right click lands on the focused row. That row is
            ' selected first, so OpenTestData can read it from SelectedItems.
            If listChartData.FocusedItem IsNot Nothing AndAlso listChartData.FocusedItem.Bounds.Contains(e.Location) Then
                Dim selectedListviewItem As ListViewItem = listChartData.GetItemAt(e.X, e.Y)
                If selectedListviewItem IsNot Nothing Then
                    selectedListviewItem.Selected = True
                    ContextMenuStrip1.Show(listChartData, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub OpenTestDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click
        OpenTestData()
    End Sub
#End Region
End Class
