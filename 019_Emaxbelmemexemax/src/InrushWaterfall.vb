' Plots each test record's inrush RMS current against time as one series in a waterfall chart, and
' lists the same records in a checkable list with three scalar values per row. The constructor
' builds the series first, then fills the list from the chart's active series, then highlights the
' first entry. listViewSelectionList and selectedListViewIndex are shared by the chart highlight,
' the red list-row colouring and the next/previous navigation. Unchecking a row disables its
' series, but the last checked row cannot be unchecked. A right-click menu opens the chosen record
' in a separate inrush form.
Imports Emax.belmemex.emax.EmaxCalculations
Imports belmemex.util
Public Class InrushWaterfall
#Region "Class Level Declarations"
    Private m_AtdList As List(Of ZenroLin.belmemex.emax.ActiveTestData)
    Dim currentOneList As New List(Of System.Windows.Forms.DataVisualization.Charting.Series)
    Dim currentTwoList As New List(Of System.Windows.Forms.DataVisualization.Charting.Series)
    Dim currentThreeList As New List(Of System.Windows.Forms.DataVisualization.Charting.Series)
    ''' <summary>
    ''' One WaterFallTag per test record, in the order the series were added; its indices pick the
    ''' chart series and are also used as listChartData item indices.
    ''' </summary>
    Private listViewSelectionList As New List(Of WaterFallTag)
    ''' <summary>
    ''' Starts at 0, so highlightFirstItem highlights the first entry of listViewSelectionList.
    ''' </summary>
    Private selectedListViewIndex As Integer = 0
#End Region

#Region "Accessors"

    Private Property AtdList() As List(Of ZenroLin.belmemex.emax.ActiveTestData)
        Get
            Return m_AtdList
        End Get
        Set(ByVal value As List(Of ZenroLin.belmemex.emax.ActiveTestData))
            m_AtdList = value
        End Set
    End Property

#End Region

#Region "Constructor / Destructor / Form events"

    ''' <summary>
    ''' The order matters: AtdList must be set before CreateSeriesDataForGraph reads it, the chart
    ''' must exist before series are added, and highlightFirstItem needs at least one entry, since
    ''' Item(0) throws for an empty testDataList.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, ByVal testDataList As List(Of ZenroLin.belmemex.emax.ActiveTestData))
        MyBase.New(references, True)
        AtdList = testDataList
        InitializeComponent()
        CreateSeriesDataForGraph()
        PopulateScalarDataChart()
        highlightFirstItem()
    End Sub

    Private Sub highlightFirstItem()
        WaterfallChart.HighlightSeries(listViewSelectionList.Item(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)
    End Sub

#End Region

#Region "Methods"

    Private Sub CreateSeriesDataForGraph()
        Try
            For Each calcAtd As ZenroLin.belmemex.emax.ActiveTestData In AtdList
                ' Runs before the loop below reads inrush.SampFreqFactor for this record.
                HACK_GetSampFreqFactor(calcAtd)
                Dim tmpSeries As New System.Windows.Forms.DataVisualization.Charting.Series
                Dim xVal As Double
                Dim yVal As Double

                For i As Integer = 0 To calcAtd.inrush.SampNum - 1
                    ' Converts the sample index to seconds, e.g. SampFreqFactor 1 and SampFreq
                    ' 1000 put sample 250 at x = 0.25.
                    xVal = i * (calcAtd.inrush.SampFreqFactor / calcAtd.inrush.SampFreq)
                    yVal = calcAtd.inrush.RMSData(i)
                    tmpSeries.Points.AddXY(xVal, yVal)
                Next

                SetSeriesProperties(tmpSeries, calcAtd)
                Me.WaterfallChart.AddSeries(tmpSeries, 0)
                ' Tag is the WaterFallTag that SetSeriesProperties just attached, so that call
                ' must come first.
                listViewSelectionList.Add(tmpSeries.Tag)
            Next

            WaterfallChart.SetAxisYTitle(MultiLang.Translate("Current (A)"))
            WaterfallChart.SetAxisXTitle(MultiLang.Translate("Time (s)"))
            WaterfallChart.AxisY.LabelStyle.Format = "f1"
            WaterfallChart.AxisX.LabelStyle.Format = "f1"

        Catch ex As Exception
            ' Any exception stops the loop, so series already added stay on the chart and later
            ' records are skipped.
            InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to populate the chart with data"), MultiLang.Translate("Error"))
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Links the series and its test record both ways through the tag, so a list row, a chart
    ''' series and the record can each reach the others.
    ''' </summary>
    Private Sub SetSeriesProperties(ByRef series As System.Windows.Forms.DataVisualization.Charting.Series, ByRef atd As ZenroLin.belmemex.emax.ActiveTestData)
        Dim tmpTag As New WaterFallTag
        series.LegendText = atd.com.m_GMTDisplayTestDateTime
        series.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        tmpTag.atd = atd
        tmpTag.chartSeries = series
        series.Tag = tmpTag
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        MoveToNextSeries()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        MoveToPreviousSeries()
    End Sub

    Private Sub MoveToPreviousSeries()
        Dim fauxExit As Boolean = False
        WaterfallChart.UnHighlightCurrentSeries(listViewSelectionList.Item(selectedListViewIndex).chartSeries)
        selectedListViewIndex -= 1
        ' VB Mod keeps the sign of the dividend, so -1 Mod 3 gives -1 and the check below wraps it
        ' to the last index, 2.
        selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count
        If selectedListViewIndex < 0 Then
            selectedListViewIndex = Math.Max(0, listViewSelectionList.Count - 1)
        End If
        ' if item at spot isn't selected, select the next one, and if it is, then set it to the index
        If Not listChartData.Items(selectedListViewIndex).Checked Then
            ' Steps backward, wrapping the same way, until a checked row is found; this ends only
            ' while some row is checked.
            Do While Not fauxExit
                selectedListViewIndex -= 1
                selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count
                If selectedListViewIndex < 0 Then
                    selectedListViewIndex = Math.Max(0, listViewSelectionList.Count - 1)
                End If
                If listChartData.Items(selectedListViewIndex).Checked Then
                    fauxExit = True
                End If
            Loop
        End If

        WaterfallChart.HighlightSeries(listViewSelectionList.Item(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)
    End Sub

    Private Sub MoveToNextSeries()
        Dim fauxExit As Boolean = False
        WaterfallChart.UnHighlightCurrentSeries(listViewSelectionList.Item(selectedListViewIndex).chartSeries)
        selectedListViewIndex += 1
        ' Wraps past the end, e.g. index 2 with 3 entries becomes 3 Mod 3 = 0.
        selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count
        If Not listChartData.Items(selectedListViewIndex).Checked Then
            ' Steps forward past unchecked rows; it needs at least one checked row to end.
            Do While Not fauxExit
                selectedListViewIndex += 1
                selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count
                If listChartData.Items(selectedListViewIndex).Checked Then
                    fauxExit = True
                End If
            Loop
        End If
        WaterfallChart.HighlightSeries(listViewSelectionList.Item(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)
    End Sub

    ''' <summary>
    ''' Clears every row to black first, so only one row is red at a time.
    ''' </summary>
    Private Sub HighlightListViewItem(ByVal index As Integer)
        SetChartDataColorToBlack()
        ' Guards against an index beyond the rows in the list view.
        If index < listChartData.Items.Count Then
            listChartData.Items(index).ForeColor = Drawing.Color.Red
            For Each subItem As System.Windows.Forms.ListViewItem.ListViewSubItem In listChartData.Items(selectedListViewIndex).SubItems
                subItem.ForeColor = Drawing.Color.Red
            Next
        End If

    End Sub

    Private Sub SetChartDataColorToBlack()
        For Each item As Windows.Forms.ListViewItem In listChartData.Items
            item.ForeColor = Drawing.Color.Black
            For Each subItem As System.Windows.Forms.ListViewItem.ListViewSubItem In item.SubItems
                subItem.ForeColor = Drawing.Color.Black
            Next
        Next
    End Sub

    ''' <summary>
    ''' Errors are only reported through Debug.DisplayError and not rethrown, so the caller gets no
    ''' sign that saving failed.
    ''' </summary>
    Public Sub SaveChartImage(ByVal imageStream As IO.Stream, ByVal format As System.Drawing.Imaging.ImageFormat)
        Try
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

    Private Sub Current1RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SwitchGraphDataToSeries(currentOneList)
    End Sub

    Private Sub Current2RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SwitchGraphDataToSeries(currentTwoList)
    End Sub

    Private Sub Current3RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SwitchGraphDataToSeries(currentThreeList)
    End Sub

    ''' <summary>
    ''' Captures the highlighted index first, disables every series, enables only those in
    ''' seriesList, then highlights the same index again.
    ''' </summary>
    Private Sub SwitchGraphDataToSeries(ByVal seriesList As List(Of System.Windows.Forms.DataVisualization.Charting.Series))
        Dim index As Integer = Me.WaterfallChart.CurrentSeriesIndex
        For Each tmpSeries As System.Windows.Forms.DataVisualization.Charting.Series In Me.WaterfallChart.Series
            tmpSeries.Enabled = False
        Next
        For Each tmpList As System.Windows.Forms.DataVisualization.Charting.Series In seriesList
            tmpList.Enabled = True
        Next
        WaterfallChart.HighlightSeries(index)
    End Sub

#End Region

#Region "Populate controls"

    Private Sub PopulateScalarDataChart()
        Try
            listChartData.Items.Clear()
            WaterfallChart.ActiveSeries.Reverse()
            ' Each active series becomes one checked row carrying the same WaterFallTag as the
            ' series.
            For Each tmpSeries As System.Windows.Forms.DataVisualization.Charting.Series In WaterfallChart.ActiveSeries

                Dim tag As WaterFallTag = CType(tmpSeries.Tag, WaterFallTag)
                listChartData.CheckBoxes = True
                Dim tmpLvi As System.Windows.Forms.ListViewItem = listChartData.Items.Add(tag.atd.com.m_GMTDisplayTestDateTime)
                tmpLvi.Checked = True
                Dim ds As System.Data.DataSet = tag.atd.com.m_TestDataDataSet
                Dim alarmRef As Object = MyBase.References.GetComponentRef("Alert Alarm")
                Dim dataHelper As New WaterfallFormHelper(ds, alarmRef)
                ' The three sub-items are formatted scalar values found by test time and a fixed
                ' data point number; the columns follow the order of these calls.
                tmpLvi.SubItems.Add(dataHelper.GetFormattedScalarValueForDataPoint(tag.atd.com.m_GMTTestDateTime, 34))
                tmpLvi.SubItems.Add(dataHelper.GetFormattedScalarValueForDataPoint(tag.atd.com.m_GMTTestDateTime, 66))
                tmpLvi.SubItems.Add(dataHelper.GetFormattedScalarValueForDataPoint(tag.atd.com.m_GMTTestDateTime, 116))
                tmpLvi.Tag = tag
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "UI Elements"

    ''' <summary>
    ''' ItemCheck fires before the state changes, so e.CurrentValue is the old state: Unchecked
    ''' means the row is being checked and its series is re-enabled.
    ''' </summary>
    Private Sub listChartData_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles listChartData.ItemCheck
        Dim atd As New WaterFallTag
        ' The tag set in PopulateScalarDataChart replaces the new WaterFallTag created on the line
        ' above.
        atd = listChartData.Items(e.Index).Tag

        If e.CurrentValue = CheckState.Unchecked Then
            WaterfallChart.EnableSeries(atd.chartSeries)
        Else
            If Not isOnlyCheckedItem(e.Index) Then
                ' The highlight moves off the row before its series is disabled; because the row
                ' still reads as checked and the move starts at the next index, it lands on
                ' another checked row.
                If e.Index = selectedListViewIndex Then
                    MoveToNextSeries()
                End If
                WaterfallChart.DisableSeries(atd.chartSeries)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Can't unselect all items"))
                ' Setting NewValue back to Checked cancels the uncheck, which keeps at least one
                ' row checked for the navigation loops.
                e.NewValue = CheckState.Checked
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True when no row other than index is checked; during ItemCheck the row at index
    ''' still shows its old state, so it is skipped.
    ''' </summary>
    Private Function isOnlyCheckedItem(index As Integer) As Boolean
        Dim isOnly As Boolean = True
        For Each clv As ListViewItem In listChartData.Items
            If Not clv.Index = index Then
                If clv.Checked Then
                    isOnly = False
                End If
            End If
        Next
        Return isOnly
    End Function

    ''' <summary>
    ''' Only the first selected row is used, and nothing happens when no row is selected.
    ''' </summary>
    Private Sub OpenTestData()
        Try
            If Me.listChartData.SelectedItems.Count > 0 Then
                Dim tmpWf As WaterFallTag = Me.listChartData.SelectedItems(0).Tag
                Dim calcAtd As ZenroLin.belmemex.emax.ActiveTestData = tmpWf.atd
                ' Sets the test name on the record before the inrush form is built from it.
                calcAtd.com.controlDefTestName = "inrushstartup"

                Dim newTestForm As FormInRush = CType(New InitForms(Me.References, calcAtd).initFormInRushSpectrum(), FormInRush)
                newTestForm.Show()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub listChartData_MouseClick(sender As Object, e As MouseEventArgs) Handles listChartData.MouseClick
        If e.Button = MouseButtons.Right Then
            ' The menu shows only when the right-click falls inside the focused row and a row is
            ' found under the cursor.
            If Me.listChartData.FocusedItem.Bounds.Contains(e.Location) Then
                Dim selectedItem As ListViewItem
                selectedItem = Me.listChartData.GetItemAt(e.X, e.Y)
                If selectedItem IsNot Nothing Then
                    ' Selecting the row first makes OpenTestData pick up this row from
                    ' SelectedItems.
                    selectedItem.Selected = True
                    Me.ContextMenuStrip1.Show(Me.listChartData, e.Location)
                End If
            End If
        End If
    End Sub
    Private Sub OpenTestDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click
        OpenTestData()
    End Sub
#End Region
End Class
