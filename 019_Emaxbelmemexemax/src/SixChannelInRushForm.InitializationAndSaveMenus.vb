' Sets up a six-channel inrush analysis form: it fills the scale, save-length, channel and
' tolerance lists, and draws the time-domain and RMS charts through two chart helpers. It places
' vertical cursors on both charts and fills the duration and spectrum grids. It also handles the
' buttons and menus for labels, tables, start/end marking, closing and saving. The constructor
' only stores references; FormInitialize must run next, because it creates the helpers and
' calculator that RefreshChartsAndDataDisplays and EstimateStartUp depend on. The ActiveTestData
' held in atd is shared state: it supplies the channel, start time, duration and raw samples, and
' receives the estimated start-up values and any user-selected save range.
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.calculations
Imports FarPoint.Win.Spread
Imports ZenroLin.Simplified
Imports belmemex.util
Imports ZenroLin.belmemex.emax

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable, ISaveTestData

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ConditionCodeMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Each checkbox array is 3 by 3 (indexes 0 to 2 in each dimension). The charting component
    ''' fetched here from refs is looked up again through UI in FormInitialize.
    ''' </summary>
    Public Sub New(ByRef testData As ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _channelDisplayArray = New CheckBox(2, 2) {}
        _channelDisplayArrayRaw = New CheckBox(2, 2) {}
        _refs = refs
        _inrushGraphs = New InRushGraphs(_refs)
        _charting = _refs.GetComponentRef("Charting")
        atd = testData
    End Sub

    Public Function FormInitialize() As Boolean
        Try
            InitializeComponent()
            ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
            AddHandler chart.MouseDown, AddressOf chart_MouseDown
            AddHandler chart.MouseMove, AddressOf chart_MouseMove
            Application.DoEvents()

            _charting = UI.getComponentRef("Charting")
            ' Selection starts on the channel the capture was recorded on.
            atd.inrush.SelectedChannel = atd.inrush.Channel

            'if in rush tech is used chDataAmount should be assigned to 4 for the time domain graph
            chartRMS.Tag = 4

            ' The calculator must exist before EstimateStartUp runs further down this method.
            inrushCalcs = New calculations.InRush(ReferenceObjects.CreateReferenceObject(UI), atd)
            InitializeComboBoxData()

            'if in single mode don't show save range controls
            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.Single Then
                gboxSaveRange.Visible = False
            Else
                gboxSaveRange.Visible = True
            End If

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.inrush.ProbeSetting), Nothing)

            ' A fresh dataset is attached before the charting component builds its chart data set
            ' into it.
            atd.inrush.Spec.dsChartXML = New DataSet("InRushStartUp")
            _charting.CreateChartDataSet(atd.inrush.Spec.dsChartXML)

            ' Both helpers must exist before RefreshChartsAndDataDisplays, which reads cursors and
            ' series from them.
            _rmsHelper = New SixChannelInrushChartDataHelper(chartRMS)
            _timeDomainHelper = New SixChannelInrushChartDataHelper(chart)
            RefreshChartsAndDataDisplays()

            'if start time doesn't exists calc automatically
            If atd.inrush.StartTime < 0.0! Or atd.com.m_Mode = Mode.Test Then
                EstimateStartUp()
            End If

            ' refresh the GridDuraiton -information
            If atd.inrush.StartTime <> -1 Then
                InitGridDuration()
            End If


            MultiLang.TranslateSpreadSheet(gridDuration)
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            chartLegendRMS.Header.Text = MultiLang.Translate("Legend")

            'used in save file to identify commands to save certain lines of the form
            FormId = atd.inrush.Spec.FormID(CInt(atd.com.m_TestTypeId))

            AssignCheckboxesToArray()
            AddChartInfo()

            ' Remembers the raw chart's scroll position as it stands once setup is done.
            _scrollerValueRaw = scrollBarRaw.Value


            ' Set only after the charts, grids and checkbox array are built;
            ' chkVerticle_CheckStateChanged ignores events until then.
            isFormInitialize = True

            'if debug mode and form initialized allow the data to be saved locally for testing
            If UI.DebugMode() And (atd.com.m_Mode = Mode.Test) Then
                If MessageBox.Show(MultiLang.Translate("Would you like to save the raw data to a local file?"), MultiLang.Translate("Save Raw Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim helper As New SixChannelInrushHelper()

                    'method to save local file returns true if success
                    If helper.SaveDataToLocalFile(atd, UI.GetDefaultFileSaveLocation()) Then
                        InformUser.Info(MultiLang.TranslateFormat("Saved file to: {0}", UI.GetDefaultFileSaveLocation()), MultiLang.Translate("File Saved"))
                    Else
                        InformUser.Exception(MultiLang.Translate("Failed to save the file"), Nothing, MultiLang.Translate("Error"))
                    End If
                End If
            End If

            ' Only the top panels are shown, filling their area; the bottom panels stay hidden.
            topPNL.Dock = DockStyle.Fill
            topTdPNL.Dock = DockStyle.Fill
            bottomTdPNL.Visible = False
            bottomPNL.Visible = False
            ' The tab handler is attached last, so nothing done during setup reaches it.
            AddHandler TabControl1.SelectedIndexChanged, AddressOf TabControl_TabIndexChanged
            Return True
        Catch ex As Exception
            ' The error is shown and then rethrown, so this function either returns True or
            ' throws; it never returns False.
            Debug.DisplayError(ex, "")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Typed as Object, so every call made through UI is late-bound.
    ''' </summary>
    Private ReadOnly Property UI As Object
        Get
            Return _refs.UI
        End Get
    End Property

    Private Sub RefreshChartsAndDataDisplays()
        Dim channel As SixChannelData

        ' A False result from graphing is turned into an exception; RefreshChartsAndDataDisplays
        ' has no other failure path for drawing.
        If Not _inrushGraphs.SixChannelInRush(chart, ChartLegend, chartRMS, chartLegendRMS, atd) Then
            Throw New Exception(MultiLang.Translate("An error occurred while graphing the Inrush data"))
        End If

        _verticalCursor = _timeDomainHelper.GetVerticalCursor()
        _verticalCursor.Display = SeriesDisplayEnum.Show
        _verticalCursor.LineStyle.Thickness = 3
        _verticalCursorRMS = _rmsHelper.GetVerticalCursor()
        _verticalCursorRMS.Display = SeriesDisplayEnum.Show

        Dim retriever As ChartSeriesRetriever
        Dim peakSeries As ChartDataSeries
        Try
            retriever = New ChartSeriesRetriever()
            ' The peak series label uses the 1-based channel number, e.g. Channel 0 looks for
            ' "ABSOLUTE_PEAKS-current-peak-1". The RMS cursor goes to that series' first X value.
            ' If the series or point is missing, the error is only shown and the cursor stays
            ' where it was.
            peakSeries = retriever.GetSeriesWithLabel(_rmsHelper.PrimaryGroupSeriesCollection, String.Format("ABSOLUTE_PEAKS-current-peak-{0}", atd.inrush.Channel + 1))
            _charting.MoveVerticle(_verticalCursorRMS, peakSeries.X(0))
        Catch ex As Exception
            Debug.DisplayError(ex, "An error occurred while attempting to move the vertical cursor to the peak")
        End Try

        UpdateRMSCursorPointData()
        RefreshRMSGridSpectrumPeakData()
        ' All current peak series are hidden first, then only the selected channel's data and peak
        ' series are shown again below.
        _rmsHelper.HideAllCurrentPeaks()

        ' Current1 is the default, so a Channel value outside 0 to 2 still shows Current1, but no
        ' checkbox is ticked.
        channel = SixChannelData.Current1
        Select Case atd.inrush.Channel
            Case 0
                cbCurrent1.Checked = True
                channel = SixChannelData.Current1
            Case 1
                cbCurrent2.Checked = True
                channel = SixChannelData.Current2
            Case 2
                cbCurrent3.Checked = True
                channel = SixChannelData.Current3
        End Select

        _rmsHelper.GetDataSeries(channel).Display = SeriesDisplayEnum.Show
        _rmsHelper.GetPeakSeries(channel).Display = SeriesDisplayEnum.Show

        Try
            ' Each of the six channel checkboxes is passed through ToggleChannel; the grids and
            ' cursor readout are then refreshed once more. Failures here are shown but do not stop
            ' the form.
            ToggleChannel(cbCurrent1)
            ToggleChannel(cbCurrent2)
            ToggleChannel(cbCurrent3)
            ToggleChannel(cbVoltage1)
            ToggleChannel(cbVoltage2)
            ToggleChannel(cbVoltage3)
            InitGridDuration()
            RefreshRMSGridSpectrumPeakData()
            UpdateRMSCursorPointData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub InitializeComboBoxData()
        ' "Full" uses the whole capture length, and each zoom item is a multiple of the
        ' coefficient. For example, capture length 15 gives coefficient 4, so x2 is 8 and x256 is
        ' 1024.
        Dim coefficient As Integer = CalculateResolutionCoefficient(atd.inrush.CaptureLength)
        Dim scaleFull As New GuiItem(MultiLang.Translate("Full"), atd.inrush.CaptureLength)
        Dim scale2 As New GuiItem(MultiLang.TranslateFormat("x {0}", 2), coefficient * 2)
        Dim scale4 As New GuiItem(MultiLang.TranslateFormat("x {0}", 4), coefficient * 4)
        Dim scale8 As New GuiItem(MultiLang.TranslateFormat("x {0}", 8), coefficient * 8)
        Dim scale16 As New GuiItem(MultiLang.TranslateFormat("x {0}", 16), coefficient * 16)
        Dim scale32 As New GuiItem(MultiLang.TranslateFormat("x {0}", 32), coefficient * 32)
        Dim scale64 As New GuiItem(MultiLang.TranslateFormat("x {0}", 64), coefficient * 64)
        Dim scale128 As New GuiItem(MultiLang.TranslateFormat("x {0}", 128), coefficient * 128)
        Dim scale256 As New GuiItem(MultiLang.TranslateFormat("x {0}", 256), coefficient * 256)

        cboScale.Items.Add(scaleFull)
        cboScale.Items.Add(scale2)
        cboScale.Items.Add(scale4)
        cboScale.Items.Add(scale8)
        cboScale.Items.Add(scale16)
        cboScale.Items.Add(scale32)
        cboScale.Items.Add(scale64)
        cboScale.Items.Add(scale128)
        cboScale.Items.Add(scale256)

        ' The RMS list reuses the same GuiItem instances as the raw-chart list.
        cboScaleRMS.Items.Add(scaleFull)
        cboScaleRMS.Items.Add(scale2)
        cboScaleRMS.Items.Add(scale4)
        cboScaleRMS.Items.Add(scale8)
        cboScaleRMS.Items.Add(scale16)
        cboScaleRMS.Items.Add(scale32)
        cboScaleRMS.Items.Add(scale64)
        cboScaleRMS.Items.Add(scale128)
        cboScaleRMS.Items.Add(scale256)

        Dim selectedChannelIndex As Integer

        _charting.SetSlider(chartRMS.ChartArea.AxisX, chartRMS.ChartGroups(atd.inrush.Spec.chGroup_Prm), scrollBarRMS, cboScaleRMS.SelectedIndex)
        _charting.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), scrollBarRaw, cboScale.SelectedIndex)

        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("1 second"), 1))
        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("5 seconds"), 5))
        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("15 seconds"), 15))

        ' Both scale lists and the save-length list start on their first entry ("Full" and "1
        ' second").
        cboScale.SelectedIndex = 0
        cboScaleRMS.SelectedIndex = 0
        cboSaveLength.SelectedIndex = 0

        ' Voltage and current alternate per phase, so the order is V1, I1, V2, I2, V3, I3.
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 1 (V1)"), "data-V1"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 1 (I1)"), "data-I1"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 2 (V2)"), "data-V2"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 2 (I2)"), "data-I2"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 3 (V3)"), "data-V3"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 3 (I3)"), "data-I3"))

        ' The current of channel n sits at index 2n+1; e.g. Channel 1 selects index 3, "Current 2
        ' (I2)".
        selectedChannelIndex = atd.inrush.Channel * 2 + 1
        comboBoxSelectedChannel.SelectedIndex = selectedChannelIndex

        ' Adds tolerance values 3 through 21; index 3 below selects the value 6.
        For tolerance As Integer = 3 To 21
            cboTolerance.Items.Add(tolerance)
        Next
        cboTolerance.SelectedIndex = 3
    End Sub

    Private Function CalculateResolutionCoefficient(captureLength As Integer) As Integer
        ' Uses floating division, and CInt rounds to the nearest integer (ties to even). For
        ' example, 100 gives 26.67, which becomes 27.
        Return CInt(captureLength / 15 * 4)
    End Function

    ''' <summary>
    ''' Each add button passes two flags to AddTableLabel, first for tables and then for labels; the
    ''' "both" buttons set both.
    ''' </summary>
    Private Sub cmdAddTables_Click(sender As Object, e As EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(sender As Object, e As EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(sender As Object, e As EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub

    Private Sub cmdClearLabels_Click(sender As Object, e As EventArgs) Handles cmdClearLabels.Click
        _rmsHelper.ClearUserLabels()
    End Sub

    Private Sub cmdClearTables_Click(sender As Object, e As EventArgs) Handles cmdClearTables.Click
        ClearUserTables()
    End Sub

    Private Sub cmdClearBoth_Click(sender As Object, e As EventArgs) Handles cmdClearBoth.Click
        ClearUserTables()
        _rmsHelper.ClearUserLabels()
    End Sub

    '******************************************************************************
    ' 
    '       clears all tables on the innrush forms workspace
    '
    '******************************************************************************
    Private Sub ClearUserTables()
        Try
            ' The first four spectrum columns are kept, and every column from index 4 onward is
            ' removed. If removal fails, the error is logged and the user is told.
            Dim columns As FarPoint.Win.Spread.Columns = gridSpectrum.ActiveSheet.Columns

            Dim num = CShort(columns.Count)
            columns.Remove(4, num - 4)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("Unable to clear the data."), Nothing, "Error")
        End Try
    End Sub

    Private Sub chkVerticle_CheckStateChanged(sender As Object, e As EventArgs) Handles chkVerticle.CheckStateChanged
        ' Events are ignored until FormInitialize has finished. After that, this shows or hides
        ' the RMS cursor and enables or disables the eight buttons that work from the cursor.
        If isFormInitialize Then
            Dim isChecked As Boolean = sender.Checked
            Dim display As SeriesDisplayEnum = SeriesDisplayEnum.Hide
            If isChecked Then display = SeriesDisplayEnum.Show
            _verticalCursorRMS.Display = display
            cmdAddBoth.Enabled = isChecked
            cmdAddLabels.Enabled = isChecked
            cmdAddTables.Enabled = isChecked
            cmdLeft.Enabled = isChecked
            cmdRight.Enabled = isChecked
            cmdFindPeak.Enabled = isChecked
            cmdStart.Enabled = isChecked
            cmdEnd.Enabled = isChecked
        End If
    End Sub

    ''' <summary>
    ''' True marks the start-up start point and False marks its end, in SetStartUpDuration.
    ''' </summary>
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        SetStartUpDuration(True)
    End Sub

    Private Sub cmdEnd_Click(sender As Object, e As EventArgs) Handles cmdEnd.Click
        SetStartUpDuration(False)
    End Sub

    Private Sub EstimateStartUp()
        Try
            ' The estimate runs on the RMS data series of the current channel chosen by
            ' GetCorrectCurrentSelectedChannel. Only on success is the result written to the
            ' start-up duration data and the test marked as unsaved.
            If inrushCalcs.calcEstimateStartUp(_rmsHelper.GetDataSeries(GetCorrectCurrentSelectedChannel())) Then
                Dim saveData As New SaveInRushData(atd)
                saveData.Update_InRush_StartUp_Duration()
                FormControlSharedMethods.setDataSaved(atd, False)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub InitGridDuration()
        Try
            Dim sheet As SheetView = gridDuration.ActiveSheet
            ' Column 1, rows 0 to 3, shows start time, start amplitude, end time (start plus
            ' duration) and duration. For example, start 2.5 and duration 1.25 show as 2.50, the
            ' amplitude, 3.75 and 1.25.
            sheet.Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
            sheet.Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")
            sheet.Cells(2, 1).Text = Format(atd.inrush.StartTime + atd.inrush.Duration, "#.00")
            sheet.Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' These setters only store references for other members of the class to use.
    ''' </summary>
    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            _report = value
        End Set
    End Property

    Public WriteOnly Property setCursorName As String
        Set(value As String)
            _cursorName = value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Records this form's hash code as the selected open form, and its selection group.
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            ' Always False for this form.
            Return False
        End Get
    End Property

    Private Sub closeMenu_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

    Private Sub closeAllMenu_Click(sender As Object, e As EventArgs)
        ' The CloseAll flag is set on the shared test data before Close, so it is already in place
        ' when the form closes.
        atd.com.CloseAll = True
        Close()
    End Sub

    Private Sub SaveTestDataMenu_Click(sender As Object, e As EventArgs)
        Try
            ' Save failures are shown to the user and not rethrown.
            SaveTestData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Turns the time bounds (seconds) into sample indexes using the sample frequency, then keeps
    ''' every resolution-th sample of each channel. For example, sampFreq 1000, xMin 0.5, xMax 1.5
    ''' and resolution 4 give indexes 500 to 1500, so 250 points are taken from 500, 504 and so on
    ''' up to 1496.
    ''' </summary>
    Private Function ExtractRawDataBetweenBounds(rawData As Object(), xMin As Single, xMax As Single, sampFreq As Single, resolution As Integer) As Object()
        Dim extracted As Object()
        Try
            Dim startIndex As Integer = CInt(sampFreq * xMin)
            Dim endIndex As Integer = CInt(sampFreq * xMax)
            Dim pointCount As Integer = CInt((endIndex - startIndex) / resolution)
            ' The result has one Single array per channel in rawData, and every array has the same
            ' point count. Any error, such as an index past the end of a channel, makes the
            ' function return Nothing.
            Dim result(rawData.Length - 1) As Object
            Dim i As Integer
            For i = 0 To result.Length - 1
                result(i) = New Single(pointCount - 1) {}
            Next
            For channelIndex As Integer = 0 To result.Length - 1
                For pointIndex As Integer = 0 To pointCount - 1
                    Dim sourceIndex As Integer = startIndex + pointIndex * resolution
                    result(channelIndex)(pointIndex) = rawData(channelIndex)(sourceIndex)
                Next
            Next
            extracted = result
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            extracted = Nothing
        End Try
        Return extracted
    End Function

    Public Function PrepForSaveInRushSixChannelStartup(xMin As Single, xMax As Single, resolution As Integer) As Boolean
        Try
            ' Only six-channel captures are sliced; other capture types return True without
            ' changing atd.
            If atd.inrush.CaptureType = eInRushCaptureType.SixChannel Then
                atd.inrush.UserSelectedData_DataPoints = ExtractRawDataBetweenBounds(atd.inrush.SixChannelRawData, xMin, xMax, atd.inrush.SampFreq, resolution)
                ' Nothing from the extraction means it failed, so the offset and sample fields are
                ' left unchanged.
                If atd.inrush.UserSelectedData_DataPoints Is Nothing Then
                    Return False
                End If
                atd.inrush.UserSelectedData_Offset = xMin
                atd.inrush.UserSelectedData_MaxUnits = xMax
                ' The sample count is taken from the first channel's array, which is the same
                ' length as every other channel.
                atd.inrush.UserSelectedData_SampleNumber = CType(atd.inrush.UserSelectedData_DataPoints, Object())(0).length
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

End Class
