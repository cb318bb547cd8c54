' Shows a set of demodulation test results as overlaid line series on one chart, beside a
' checkable list with one row per series. The constructor builds a series per test and tags each
' with a WaterFallTag that pairs it with its test data. It then fills the list from those tags and
' highlights the first entry. One index, selectedListViewIndex, is used both into
' listViewSelectionList and into the list rows. The next and previous buttons step it cyclically
' over checked rows, and a context menu on a row opens that test in a spectrum form.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports belmemex.util.ExtensionMethods
Imports belmemex.util
Imports ZenroLin.belmemex.emax

Partial Public Class DemodWaterfall : Inherits BelmemexForm

    ''' <summary>
    ''' The scalar columns of the list. The code gives no measurement ids for them and the demodulation
    ''' save writes none of them as scalars, so each keeps an id no row has and its column stays blank.
    ''' </summary>
    Private Enum ScalarMeasurements
        ipk = -1
        thd = -2
        rs1x = -3
        rs2x = -4
        rs1xp = -5
    End Enum

    Private Property ActiveTestDataList As List(Of ActiveTestData)

    ''' <summary>
    ''' One tag per series that was built, added in ActiveTestDataList order; a test whose series
    ''' fails to build gets no entry.
    ''' </summary>
    Private listViewSelectionList As List(Of WaterFallTag)
    ''' <summary>
    ''' Position of the highlighted series, used as the same index into listViewSelectionList and
    ''' listChartData.Items.
    ''' </summary>
    Private selectedListViewIndex As Integer

    Sub New(ByRef references As ReferenceObjects, ByVal atdList As List(Of ActiveTestData))

        MyBase.New(references, True)

        listViewSelectionList = New List(Of WaterFallTag)
        selectedListViewIndex = 0

        Me.ActiveTestDataList = atdList

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Text = ActiveAsset.name

        ' These three calls must run in this order: the list is built from the series tags, and
        ' highlighting needs both the tags and the rows. With no series at all, index zero does
        ' not exist when highlighting.
        AddSeriesDataToGraph()
        PopulateScalarDataChart()
        highlightFirstItem()

    End Sub

    ''' <summary>
    ''' Creates a chart series that can be added to the demodulated chart.
    ''' </summary>
    ''' <param name="atd">active test data that contains data for the series</param>
    ''' <returns>Current demodulated waterfall chart series</returns>
    Private Function CreateSeriesDataForGraph(ByVal atd As ActiveTestData) As Series

        Try
            Dim newSeries = New Series

            ' Called before SampFreqFactor is read below.
            EmaxCalculations.HACK_GetSampFreqFactor(atd)
            Dim singleRange As Single = atd.demod.Range / 60

            ' Spacing on the x axis between adjacent samples. Example: SampFreq 25600,
            ' SampFreqFactor 2.56, Range 600 (so singleRange is 10) and 810 samples give 25600 /
            ' 1.28 = 20000, then (810 / 10 - 1) * 2 = 160, so deltaX is 125 and sample 4 sits at x
            ' = 500.
            Dim deltaX As Single = atd.demod.SampFreq / (atd.demod.SampFreqFactor / 2) / ((atd.demod.DemodData.Length / singleRange - 1) * 2)

            Dim xVal As Double
            Dim yVal As Double

            ' Sample i is plotted at x = i * deltaX, and its stored value is used as y unchanged.
            For i As Integer = 0 To atd.demod.DemodData.GetUpperBound(0)
                xVal = (i * deltaX)
                yVal = atd.demod.DemodData(i)

                newSeries.Points.AddXY(xVal, yVal)

            Next

            Return newSeries

        Catch ex As Exception

            ' On any failure the user is told and Nothing is returned, and AddSeriesDataToGraph
            ' then skips this test.
            InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to populate the chart with data"), MultiLang.Translate("Error"))
            Debug.DisplayError(ex)
            Return Nothing

        End Try

    End Function

    Private Sub AddSeriesDataToGraph()

        Dim i As Integer = 0

        For Each atd As ActiveTestData In ActiveTestDataList

            Dim tag As New WaterFallTag
            Dim chartSeries = CreateSeriesDataForGraph(atd)
            If chartSeries Is Nothing Then Continue For

            tag.atd = atd
            tag.chartSeries = chartSeries

            ' The tag travels with the series, so PopulateScalarDataChart can recover the test
            ' data from the chart later.
            chartSeries.Tag = tag
            chartSeries.ChartType = SeriesChartType.FastLine

            ' The list row built later uses the same display time, so the legend entry and the row
            ' match.
            chartSeries.LegendText = atd.com.m_GMTDisplayTestDateTime

            WaterfallChart.AddSeries(chartSeries, 0)

            listViewSelectionList.Add(tag)

            i += 1

        Next

        WaterfallChart.SetAxisYTitle(MultiLang.Translate("Amplitude (dB)"))
        WaterfallChart.SetAxisXTitle(MultiLang.Translate("Frequency (Hz)"))

        ' Y labels show three decimals, and X labels show whole numbers.
        WaterfallChart.AxisY.LabelStyle.Format = "f3"
        WaterfallChart.AxisX.LabelStyle.Format = "f0"

    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        MoveToPreviousSeries()

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        MoveToNextSeries()


    End Sub

    Private Sub highlightFirstItem()

        ' Assumes at least one series exists; an empty listViewSelectionList fails here.
        WaterfallChart.HighlightSeries(listViewSelectionList(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)

    End Sub

    Private Sub MoveToPreviousSeries()

        Dim foundNextCheckedItem As Boolean = False

        WaterfallChart.UnHighlightCurrentSeries(listViewSelectionList(selectedListViewIndex).chartSeries)

        selectedListViewIndex -= 1
        ' VB Mod keeps the sign of the dividend, so stepping back from 0 with a count of 3 gives
        ' -1 Mod 3 = -1, and the check below turns that into 2, the last row.
        selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count


        If selectedListViewIndex < 0 Then

            selectedListViewIndex = Math.Max(0, listViewSelectionList.Count - 1)


        End If

        ' Keeps stepping back over unchecked rows. The loop ends because ItemCheck never lets the
        ' last checked row be unchecked.
        If Not listChartData.Items(selectedListViewIndex).Checked Then

            While foundNextCheckedItem = False

                selectedListViewIndex -= 1
                selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count

                If selectedListViewIndex < 0 Then

                    selectedListViewIndex = Math.Max(0, listViewSelectionList.Count - 1)

                End If

                If (listChartData.Items(selectedListViewIndex).Checked) Then

                    foundNextCheckedItem = True

                End If

            End While

        End If


        WaterfallChart.HighlightSeries(listViewSelectionList(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)

    End Sub

    Private Sub MoveToNextSeries()


        Dim foundNextCheckedItem As Boolean = False

        WaterfallChart.UnHighlightCurrentSeries(listViewSelectionList(selectedListViewIndex).chartSeries)

        selectedListViewIndex += 1
        ' Example: with a count of 3, index 2 steps to 3 Mod 3 = 0, so it wraps to the first row.
        selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count

        ' When called from ItemCheck for the row being unchecked, that row still reads as checked.
        ' isOnlyCheckedItem has already found another checked row, and this loop reaches it before
        ' wrapping back.
        If Not listChartData.Items(selectedListViewIndex).Checked Then

            While foundNextCheckedItem = False

                selectedListViewIndex += 1
                selectedListViewIndex = selectedListViewIndex Mod listViewSelectionList.Count

                If listChartData.Items(selectedListViewIndex).Checked Then
                    foundNextCheckedItem = True
                End If

            End While


        End If

        WaterfallChart.HighlightSeries(listViewSelectionList(selectedListViewIndex).chartSeries)
        HighlightListViewItem(selectedListViewIndex)

    End Sub

    Private Sub HighlightListViewItem(ByVal index As Integer)

        ' All rows go back to black first, so at most one row is red; an index past the row count
        ' leaves every row black.
        SetChartDataColorToBlack()

        If index < listChartData.Items.Count Then


            listChartData.Items(index).ForeColor = Color.Red

            For Each item In listChartData.Items(index).SubItems
                CType(item, ListViewItem.ListViewSubItem).ForeColor = Color.Red
            Next

        End If

    End Sub

    Private Sub SetChartDataColorToBlack()

        For Each item In listChartData.Items
            CType(item, ListViewItem).ForeColor = Color.Black

            For Each subItem In CType(item, ListViewItem).SubItems

                CType(subItem, ListViewItem.ListViewSubItem).ForeColor = Color.Black

            Next
        Next

    End Sub

    Public Sub SaveChartImage(ByVal imageStream As Stream, ByVal format As Imaging.ImageFormat)
        Try
            ' Errors go to Debug.DisplayError and are not rethrown, so the caller gets no sign
            ' that the image was not written.
            WaterfallChart.SaveImage(imageStream, format)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Public Sub SaveChartImage(ByVal imageFileName As String, ByVal format As Imaging.ImageFormat)
        Try
            WaterfallChart.SaveImage(imageFileName, format)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub
    Private Sub SwitchGraphDataToSeries(ByVal seriesList As List(Of Series))

        ' Only the series in seriesList stay enabled, and the highlight is then restored by the
        ' index that was current before.
        Dim origionalSeriesIndex As Integer = WaterfallChart.CurrentSeriesIndex

        For Each chartSeries In WaterfallChart.Series

            chartSeries.Enabled = False

        Next

        For Each chartSeries In seriesList

            chartSeries.Enabled = True

        Next

        WaterfallChart.HighlightSeries(origionalSeriesIndex)

    End Sub

    Private Sub PopulateScalarDataChart()

        Try
            listChartData.Items.Clear()

            ' Rows are built from the chart's active series, and each row's Tag is the same
            ' WaterFallTag object that its series carries.
            WaterfallChart.ActiveSeries.Reverse()
            For Each chartSeries In WaterfallChart.ActiveSeries

                Dim tag As New WaterFallTag
                tag = CType(chartSeries.Tag, WaterFallTag)

                Dim atd As ActiveTestData
                atd = CType(tag.atd, ActiveTestData)

                listChartData.CheckBoxes = True

                Dim item As ListViewItem = listChartData.Items.Add(atd.com.m_GMTDisplayTestDateTime)
                ' Tagged before it is checked: the check handler switches the tag's series on.
                item.Tag = tag
                item.Checked = True
                ' A helper is built for each row from that test's dataset and the "Alert Alarm"
                ' component reference.
                Dim Helper = New WaterfallFormHelper(atd.com.m_TestDataDataSet, References.GetComponentRef("Alert Alarm"))
                ' Each sub-item looks up a scalar by the test's GMT time and a ScalarMeasurements
                ' id.
                item.SubItems.Add(Helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, ScalarMeasurements.ipk))
                item.SubItems.Add(Helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, ScalarMeasurements.thd))
                item.SubItems.Add(Helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, ScalarMeasurements.rs1x))
                item.SubItems.Add(Helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, ScalarMeasurements.rs2x))
                item.SubItems.Add(Helper.GetFormattedScalarValueForDataPoint(atd.com.m_GMTTestDateTime, ScalarMeasurements.rs1xp))
            Next

        Catch ex As Exception

            Debug.DisplayError(ex)

        End Try

    End Sub

    Private Sub listChartData_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles listChartData.ItemCheck

        Dim tag As New WaterFallTag
        tag = CType(listChartData.Items(e.Index).Tag, WaterFallTag)

        ' ItemCheck fires before the state changes, so CurrentValue is the old state: Unchecked
        ' here means the row is being checked.
        If e.CurrentValue = CheckState.Unchecked Then

            WaterfallChart.EnableSeries(tag.chartSeries)

        Else
            If Not isOnlyCheckedItem(e.Index) Then

                ' The highlight moves off the selected row first, so it does not stay on a series
                ' that is about to be disabled.
                If e.Index = selectedListViewIndex Then

                    MoveToNextSeries()

                End If
                WaterfallChart.DisableSeries(tag.chartSeries)
            Else

                MessageBox.Show(MultiLang.Translate("Can't unselect all items"))

                ' Setting NewValue back to Checked cancels the uncheck.
                e.NewValue = CheckState.Checked

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no row other than the one at index is checked; the state of that row
    ''' itself is not looked at.
    ''' </summary>
    Private Function isOnlyCheckedItem(ByVal index As Integer) As Boolean

        Dim onlyCheckedItem As Boolean = True

        For Each item As ListViewItem In listChartData.Items

            If item.Index <> index Then

                If item.Checked Then

                    onlyCheckedItem = False

                End If

            End If

        Next

        Return onlyCheckedItem


    End Function

    Private Sub OpenTestData()

        Try

            If listChartData.SelectedItems.Count > 0 Then

                Dim selectedTag As WaterFallTag
                Dim atd As ActiveTestData

                selectedTag = CType(listChartData.SelectedItems(0).Tag, WaterFallTag)
                atd = selectedTag.atd

                ' Set on the test's common data before InitForms builds the spectrum form from
                ' atd.
                atd.com.controlDefTestName = "demodulation"

                Dim frmBase As FormDemodSpectrum
                frmBase = (New InitForms(References, atd)).initFormDemodSpectrum
                frmBase.Show()

            End If

        Catch ex As Exception

            Debug.DisplayError(ex)

        End Try

    End Sub

    Private Sub listChartData_MouseClick(sender As Object, e As MouseEventArgs) Handles listChartData.MouseClick

        If e.Button = MouseButtons.Right Then

            ' The menu appears only when the right-click falls inside the focused row. Selecting
            ' that row makes it SelectedItems(0), which OpenTestData reads.
            If listChartData.FocusedItem IsNot Nothing AndAlso listChartData.FocusedItem.Bounds.Contains(e.Location) Then

                Dim clickedItem As ListViewItem = listChartData.GetItemAt(e.X, e.Y)

                If clickedItem IsNot Nothing Then

                    clickedItem.Selected = True
                    ContextMenuStrip1.Show(listChartData, e.Location)

                End If

            End If

        End If

    End Sub

    Private Sub OpenTestDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenTestDataToolStripMenuItem.Click


        OpenTestData()

    End Sub
End Class
