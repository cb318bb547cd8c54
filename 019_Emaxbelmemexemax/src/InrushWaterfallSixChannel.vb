' Shows inrush RMS captures from several test records as a waterfall chart, one channel at a time
' (three currents or three voltages), next to a list with each record's date and three scalar
' values. Each record becomes a DataPointItem that turns its six channel arrays into six
' time-based chart series, and every series is added to the chart up front. Radio buttons then
' choose which channel's series are shown, list check boxes show or hide a whole record, and the
' Previous/Next buttons move the highlight, with the matching list row turned red. The
' currentSelection and dataPointList fields tie these together, so dataPointList must be filled
' before any series is switched or the list is built.
Imports belmemex.util
Imports System.IO
Public Class InrushWaterfallSixChannel : Inherits BelmemexForm

    ''' <summary>The channel whose captures are on view.</summary>
    Private Enum SeriesName
        ''' <summary>
        ''' The order here does not match the data array order, where voltages sit at even indices,
        ''' so channels are mapped through GetSeries and the DataPointItem constructor rather than
        ''' by numeric value.
        ''' </summary>
        CurrentOne
        CurrentTwo
        CurrentThree
        VoltageOne
        VoltageTwo
        VoltageThree
    End Enum

#Region "Properties"

    Private _AtdList As List(Of ZenroLin.belmemex.emax.ActiveTestData)
    ''' <summary>
    ''' Set once by the constructor and read only when the series are built.
    ''' </summary>
    Private Property AtdList() As List(Of ZenroLin.belmemex.emax.ActiveTestData)
        Set(value As List(Of ZenroLin.belmemex.emax.ActiveTestData))
            _AtdList = value
        End Set
        Get
            Return _AtdList
        End Get
    End Property
    ''' <summary>
    ''' Shared by the radio handlers, HighlightListViewItem and listChartData_ItemChecked to decide
    ''' which of a record's six series is meant.
    ''' </summary>
    Private currentSelection As SeriesName = SeriesName.CurrentOne
    ''' <summary>
    ''' Holds one entry per test record, in AtdList order; the list view rows are added in the same
    ''' order and each row's Tag points back to its entry.
    ''' </summary>
    Private dataPointList As List(Of DataPointItem)

#End Region

#Region "Form Events"

    Public Sub New(ByRef formReferences As ReferenceObjects, testDataList As List(Of ZenroLin.belmemex.emax.ActiveTestData))
        MyBase.New(formReferences, True)

        Me.AtdList = testDataList
        dataPointList = New List(Of DataPointItem)
        InitializeComponent()
        Me.Text = ActiveAsset.name
        ' Series must exist before the channel switch and list fill below, since both walk
        ' dataPointList.
        CreateSeriesDataForGraph()
        SwitchGraphDataToSeries(SeriesName.CurrentOne)
        PopulateScalarDataChart()
        MoveToNextSeries()
    End Sub

    Private Sub CreateSeriesDataForGraph()
        Try

            dataPointList = New List(Of DataPointItem)

            For Each atd In Me.AtdList
                ' Runs on each record before its DataPointItem is built, because that constructor
                ' reads SampFreqFactor to space the time axis.
                EmaxCalculations.HACK_GetSampFreqFactor(atd)
                dataPointList.Add(New DataPointItem(atd))
            Next

            ' Every record adds all six series, so N records put 6×N series in the chart; only the
            ' chosen channel's series are enabled later.
            For Each item In dataPointList
                WaterfallChart.AddSeries(item.CurrentOne, 0)
                WaterfallChart.AddSeries(item.CurrentTwo, 0)
                WaterfallChart.AddSeries(item.CurrentThree, 0)
                WaterfallChart.AddSeries(item.VoltageOne, 0)
                WaterfallChart.AddSeries(item.VoltageTwo, 0)
                WaterfallChart.AddSeries(item.VoltageThree, 0)
            Next

            Current1RadioButton.Checked = True
            SetAxisLabelsForCurrentData()
        Catch ex As Exception
            ' Failures here are shown to the user, unlike the other handlers in this form, which
            ' only pass the error to Debug.DisplayError.
            InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to populate the chart with data"), MultiLang.Translate("Error"))
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        MoveToNextSeries()
    End Sub

    Private Sub btnPrevious_Click(sender As System.Object, e As System.EventArgs) Handles btnPrevious.Click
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


#End Region

#Region "Helpers"

    Private Sub HighlightListViewItem(ByVal index As Integer)
        SetChartDataColorToBlack()
        ' The index serves only as a range check; the row to mark is found by comparing series
        ' references, so an out-of-range index leaves every row black.
        If (index >= listChartData.Items.Count OrElse index < 0) Then
            Exit Sub
        End If
        Try


            For Each item As ListViewItem In listChartData.Items
                Dim pointItem As DataPointItem = DirectCast(item.Tag, DataPointItem)
                If (Not pointItem Is Nothing) Then
                    ' A reference comparison, so a row matches only when its record's series for
                    ' the current channel is the chart's selected series.
                    If ((pointItem.GetSeries(currentSelection) Is WaterfallChart.CurrentlySelectedSeries)) Then
                        item.ForeColor = Color.Red

                        For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                            subItem.ForeColor = Color.Red
                        Next
                        ' Only the first match is marked red; the black reset above makes sure no
                        ' earlier row stays red.
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub SetChartDataColorToBlack()
        For Each item As ListViewItem In listChartData.Items
            item.ForeColor = Color.Black
            For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                subItem.ForeColor = Color.Black
            Next
        Next
    End Sub

#End Region

#Region "Save Image"


    Public Sub SaveChartImage(ByVal imageStream As Stream, ByVal format As System.Drawing.Imaging.ImageFormat)
        Try
            ' Errors are passed to Debug.DisplayError and not rethrown, so a caller cannot tell
            ' from this method that saving failed.
            WaterfallChart.SaveImage(imageStream, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub SaveChartImage(ByVal imageFileName As String, ByVal format As System.Drawing.Imaging.ImageFormat)
        Try
            WaterfallChart.SaveImage(imageFileName, format)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "Radio Buttons"

    Private Sub Current1RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Current1RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.CurrentOne)
        PopulateScalarDataChart()
        SetAxisLabelsForCurrentData()
    End Sub

    Private Sub Current2RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Current2RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.CurrentTwo)
        PopulateScalarDataChart()
        SetAxisLabelsForCurrentData()
    End Sub

    Private Sub Current3RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Current3RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.CurrentThree)
        PopulateScalarDataChart()
        SetAxisLabelsForCurrentData()
    End Sub

    Private Sub Voltage1RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Voltage1RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.VoltageOne)
        PopulateScalarDataChart()
        SetAxisLabelsForVoltageData()
    End Sub

    Private Sub Voltage2RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Voltage2RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.VoltageTwo)
        PopulateScalarDataChart()
        SetAxisLabelsForVoltageData()
    End Sub

    Private Sub Voltage3RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Voltage3RadioButton.CheckedChanged
        SwitchGraphDataToSeries(SeriesName.VoltageThree)
        PopulateScalarDataChart()
        SetAxisLabelsForVoltageData()
    End Sub

    Private Sub SetAxisLabelsForVoltageData()
        WaterfallChart.SetAxisYTitle(MultiLang.Translate("Voltage (v)"))
        WaterfallChart.SetAxisXTitle(MultiLang.Translate("Time (s)"))
    End Sub


    Private Sub SetAxisLabelsForCurrentData()
        WaterfallChart.SetAxisYTitle(MultiLang.Translate("Current (A)"))
        WaterfallChart.SetAxisXTitle(MultiLang.Translate("Time (s)"))

        ' Y labels are shown as whole amps, e.g. 12.4 shows as "12", and X labels are shown with
        ' one decimal, e.g. 0.34 s shows as "0.3".
        WaterfallChart.AxisY.LabelStyle.Format = "f0"
        WaterfallChart.AxisX.LabelStyle.Format = "f1"
    End Sub
#End Region


#Region "Series Selection"

    Private Sub SwitchGraphDataToSeries(ByVal selectedSeries As SeriesName)
        ' Set first so that list highlighting and later check box changes act on the newly chosen
        ' channel.
        currentSelection = selectedSeries
        ' Read before all series are disabled, so the same highlight position can be restored once
        ' the new channel's series are enabled.
        Dim currentIndex As Integer = WaterfallChart.CurrentSeriesIndex
        WaterfallChart.DisableAllSeries()
        Dim lowX As Double = 0
        Dim highX As Double = 0

        For Each item As DataPointItem In dataPointList
            ' The Enabled flag belongs to the record, not the channel, so a record hidden via its
            ' check box stays hidden after switching channels.
            If (item.Enabled) Then
                WaterfallChart.EnableSeries(item.GetSeries(selectedSeries))
            Else
                WaterfallChart.DisableSeries(item.GetSeries(selectedSeries))
            End If
        Next
        WaterfallChart.RefreshViewingBoundaries()

        WaterfallChart.HighlightSeries(currentIndex)
    End Sub


#End Region

#Region "Chart Data List"

    ''' <summary>
    ''' Holds one test record and its six RMS series; Enabled mirrors the record's check box in the
    ''' list.
    ''' </summary>
    Private Class DataPointItem

        Public ATD As ZenroLin.belmemex.emax.ActiveTestData
        Public Enabled As Boolean = True
        Public CurrentOne As New DataVisualization.Charting.Series
        Public CurrentTwo As New DataVisualization.Charting.Series
        Public CurrentThree As New DataVisualization.Charting.Series
        Public VoltageOne As New DataVisualization.Charting.Series
        Public VoltageTwo As New DataVisualization.Charting.Series
        Public VoltageThree As New DataVisualization.Charting.Series

        Public Sub New(ByVal testData As ZenroLin.belmemex.emax.ActiveTestData)

            ATD = testData

            ' *************************************** HACK ***************************************
            '    This is an ugly little HACK for all versions of Inrush Current Graphs that were
            '    generated before Oct. 1, 2015.
            '
            '    Previous versions did not true de-decimation (or interpolated de-decimation) and
            '    thus they were producing graphs that were just 1 second long (starting at 0 and
            '    ending at 1), but the SampNum was clearly larger than 1000.
            '
            '    WE ARE HACKING THE sampFreq  -or-   WE ARE DEALING WITH THE ACTUAL SampNum
            '
            ' **************************************************************************************


            For i As Long = 0 To testData.inrush.SampNum - 1
                Dim j As Single = i
                ' The time step is SampFreqFactor / SampFreq, shifted by the user-selected offset;
                ' e.g. with SampFreq 1000, factor 1 and offset 0, sample i = 500 falls at 0.5 s.
                Dim time As Double = i * (testData.inrush.SampFreqFactor / testData.inrush.SampFreq) + testData.inrush.UserSelectedData_Offset
                ' Channel arrays alternate voltage and current: indices 0, 2 and 4 feed V1–V3, and
                ' indices 1, 3 and 5 feed I1–I3.
                VoltageOne.Points.AddXY(time, testData.inrush.SixChannelRmsData(0)(j))
                CurrentOne.Points.AddXY(time, testData.inrush.SixChannelRmsData(1)(j))

                VoltageTwo.Points.AddXY(time, testData.inrush.SixChannelRmsData(2)(j))
                CurrentTwo.Points.AddXY(time, testData.inrush.SixChannelRmsData(3)(j))

                VoltageThree.Points.AddXY(time, testData.inrush.SixChannelRmsData(4)(j))
                CurrentThree.Points.AddXY(time, testData.inrush.SixChannelRmsData(5)(j))
            Next

            ' Every series starts disabled; SwitchGraphDataToSeries enables only the chosen
            ' channel.
            SetSeriesProperties(CurrentOne, testData)
            SetSeriesProperties(CurrentTwo, testData)
            SetSeriesProperties(CurrentThree, testData)

            SetSeriesProperties(VoltageOne, testData)
            SetSeriesProperties(VoltageTwo, testData)
            SetSeriesProperties(VoltageThree, testData)

            ' The test date-time is appended to each legend entry so that series from different
            ' records can be told apart.
            CurrentOne.LegendText = MultiLang.Translate("I1") & " " & testData.com.m_GMTDisplayTestDateTime
            CurrentTwo.LegendText = MultiLang.Translate("I2") & " " & testData.com.m_GMTDisplayTestDateTime
            CurrentThree.LegendText = MultiLang.Translate("I3") & " " & testData.com.m_GMTDisplayTestDateTime
            VoltageOne.LegendText = MultiLang.Translate("V1") & " " & testData.com.m_GMTDisplayTestDateTime
            VoltageTwo.LegendText = MultiLang.Translate("V2") & " " & testData.com.m_GMTDisplayTestDateTime
            VoltageThree.LegendText = MultiLang.Translate("V3") & " " & testData.com.m_GMTDisplayTestDateTime
        End Sub

        ''' <summary>
        ''' Returns Nothing for any value outside the six enum members.
        ''' </summary>
        Public Function GetSeries(ByVal name As SeriesName) As DataVisualization.Charting.Series
            Dim result As DataVisualization.Charting.Series = Nothing
            Select Case name
                Case SeriesName.CurrentOne
                    result = CurrentOne

                Case SeriesName.CurrentTwo
                    result = CurrentTwo

                Case SeriesName.CurrentThree
                    result = CurrentThree

                Case SeriesName.VoltageOne
                    result = VoltageOne

                Case SeriesName.VoltageTwo
                    result = VoltageTwo

                Case SeriesName.VoltageThree
                    result = VoltageThree
            End Select
            Return result
        End Function

        Private Sub SetSeriesProperties(ByRef series As DataVisualization.Charting.Series, ByRef testData As ZenroLin.belmemex.emax.ActiveTestData)
            series.Enabled = False
            ' The Tag keeps a link from each series back to its source record.
            series.Tag = testData
            series.ChartType = DataVisualization.Charting.SeriesChartType.FastLine
        End Sub
    End Class

    Private Sub PopulateScalarDataChart()
        Try
            Me.listChartData.Items.Clear()
            WaterfallChart.ActiveSeries.Reverse()

            ' The handler is detached while rows are filled, so that setting item.Checked below
            ' does not fire listChartData_ItemChecked and toggle series while the list is half
            ' built.
            RemoveHandler listChartData.ItemChecked, AddressOf listChartData_ItemChecked

            For Each pointItem In dataPointList
                Dim atd As ZenroLin.belmemex.emax.ActiveTestData = pointItem.ATD
                Dim item As ListViewItem = listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
                Dim helper As WaterfallFormHelper = New WaterfallFormHelper(atd.com.m_TestDataDataSet, Me.References.GetComponentRef("Alert Alarm"))
                ' Each row gets three scalar values looked up by the record's test time; the
                ' numbers 34, 66 and 116 are passed to the helper as they stand.
                item.SubItems.Add(helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 34))
                item.SubItems.Add(helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 66))
                item.SubItems.Add(helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, 116))
                item.Tag = pointItem
                item.Checked = pointItem.Enabled
            Next
            AddHandler listChartData.ItemChecked, AddressOf listChartData_ItemChecked
            ' The list was just rebuilt with black rows, so the selected series' row has to be
            ' marked red again.
            HighlightListViewItem(WaterfallChart.CurrentSeriesIndex)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub listChartData_ItemCheck(sender As System.Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles listChartData.ItemCheck
        ' CheckedItems still holds the state before this change, so unchecking the last checked
        ' row is reverted, and at least one record always stays visible.
        If (listChartData.CheckedItems.Count <= 1) Then
            If (e.NewValue = CheckState.Unchecked) Then
                e.NewValue = CheckState.Checked
            End If
        End If
    End Sub

    Private Sub listChartData_ItemChecked(sender As System.Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles listChartData.ItemChecked
        Try

            Dim item As ListViewItem = e.Item
            If (Not item.Tag Is Nothing) Then
                Dim wfDataPoint As DataPointItem = DirectCast(item.Tag, DataPointItem)
                wfDataPoint.Enabled = item.Checked
                ' Only the current channel's series is toggled here; the other five pick up the
                ' Enabled flag when SwitchGraphDataToSeries runs for their channel.
                wfDataPoint.GetSeries(currentSelection).Enabled = wfDataPoint.Enabled
            End If
            ' If the row just toggled holds the highlighted series, the highlight is moved on so
            ' it does not stay on that record.
            If (listChartData.Items.IndexOf(item) = WaterfallChart.CurrentSeriesIndex) Then
                MoveToNextSeries()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub OpenTestData()
        Try
            If (Me.listChartData.SelectedItems.Count > 0) Then
                ' Only the first selected row is opened.
                Dim wfDataPoint = DirectCast(Me.listChartData.SelectedItems(0).Tag, DataPointItem)
                Dim atd = wfDataPoint.ATD
                ' The record object is shared with this form's list, so this assignment is also
                ' seen by later uses of the same record here.
                atd.com.controlDefTestName = "inrushstartup"
                Dim frmInRushSixChannel As FormInRushSixChannel = (New InitForms(Me.References, atd)).initFormInRushSpectrumSixChannel()
                frmInRushSixChannel.Show()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub listChartData_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles listChartData.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            ' A right-click first selects the row under the cursor, so OpenTestData, reached from
            ' the context menu, acts on that row.
            If (listChartData.FocusedItem.Bounds.Contains(e.Location)) Then
                Dim item As ListViewItem = listChartData.GetItemAt(e.X, e.Y)
                If (Not item Is Nothing) Then
                    item.Selected = True
                    ContextMenuStrip1.Show(listChartData, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub OpenTestDataToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenTestDataToolStripMenuItem.Click
        OpenTestData()
    End Sub

#End Region

End Class
