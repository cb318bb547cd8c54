' Sets up and wires the six-channel inrush form. FormInitialize runs the designer setup, menus,
' nameplate, combo boxes, chart helpers and grids in a fixed order, and sets isFormInitialize near
' the end. RefreshChartsAndDataDisplays graphs the data, moves the RMS cursor to the selected
' channel's absolute peak, shows only the largest current peak and passes each channel checkbox to
' ToggleChannel. atd.inrush.StartTime decides whether a start-up estimate runs and whether the
' duration grid is filled; -1 means no start time. Button handlers add or clear user tables and
' labels, set start or end, and turn the cursor tools on or off.
Imports System.IO
Imports belmemexVB6.BELMEMEXDatabase
Imports BelmemexTypes
Imports ZenroLinVB
Imports ZenroLin.belmemex.emax.OfpTypes
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ConditionCodeMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

#Region "Initialize form"
    ''' <summary>
    ''' Returns True on success; on any exception it shows the error and rethrows, so a caller never
    ''' gets False. The order matters: _charting must be fetched before InitializeComboBoxData calls
    ''' SetSlider, and both chart helpers must exist before RefreshChartsAndDataDisplays and
    ''' EstimateStartUp use them.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            ' This call is required by designer.
            InitializeComponent()
            ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
            AddHandler chart.MouseDown, AddressOf chart_MouseDown
            AddHandler chart.MouseMove, AddressOf chart_MouseMove

            initMenu()
            InitializeNameplate()

            ' Lets pending window messages be processed before the charting component is looked
            ' up.
            System.Windows.Forms.Application.DoEvents()
            _charting = UI.getComponentRef("Charting")

            ' The selected channel starts out as the test's own channel.
            atd.inrush.SelectedChannel = atd.inrush.Channel

            chartRMS.Tag = 4

            ' EstimateStartUp calculates through this object, so it has to be created before that
            ' call below.
            inrushCalcs = New calculations.InRush(ReferenceObjects.CreateReferenceObject(UI), atd)

            'Initialize the combo boxes
            InitializeComboBoxData()

            'Sets up the look of the form to either wave or screen
            If (atd.com.m_Mode = Mode.Screen) Then
                gboxSaveRange.Visible = False
            Else
                gboxSaveRange.Visible = True
            End If

            If UI.DevelopmentMode Then
                gboxDev.Visible = True
            Else
                gboxDev.Visible = False
            End If

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, CShort(atd.inrush.ProbeSetting), Nothing)
            InitializeNamePlateData()

            SetReportTitle(assemblyLocation, atd.inrush.Spec, atd)
            ' Each initialization replaces any previous chart dataset with a new empty one before
            ' the chart domain is built from it.
            atd.inrush.Spec.dsChartXML = New Data.DataSet("InRushStartUp")

            'Set the chart domain for the charts
            _charting.CreateChartDataSet(atd.inrush.Spec.dsChartXML)

            ' These wrap the RMS chart and the time-domain chart. RefreshChartsAndDataDisplays
            ' replaces the RMS helper again after graphing.
            _rmsHelper = New SixChannelInrushChartDataHelper(chartRMS)
            _timeDomainHelper = New SixChannelInrushChartDataHelper(chart)

            RefreshChartsAndDataDisplays()

            ' Or evaluates both sides. The estimate runs when no start time is set (negative) and
            ' always in Wave mode, even if a start time already exists.
            If atd.inrush.StartTime < 0 Or atd.com.m_Mode = Mode.Wave Then
                EstimateStartUp()
            End If

            'If the estimate startup function does not alter the start up time and duration that means it was unable to calculate a proper start time. 
            'So we don't want to initialize the start time and duration grid spreadsheet with -1 values
            If atd.inrush.StartTime <> -1 Then
                ' Only the exact value -1 skips the grid. A failed estimate leaves StartTime
                ' unchanged, so a start time that was already -1 stays -1.
                InitGridDuration()
            End If

            MultiLang.TranslateSpreadSheet(gridDuration) 'translate gidDuration spreadsheet
            MultiLang.TranslateSpreadSheet(gridSpectrum) 'translate gridSpectrum spreadsheet

            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            chartLegendRMS.Header.Text = MultiLang.Translate("Legend")

            ' The form id is looked up in the spec by the current test type.
            FormId = atd.inrush.Spec.FormID(atd.com.m_TestTypeId)

            AssignCheckboxesToArray()

            AddGraphInfo()
            AddChartInfo()
            AddReportInfo()

            ' The condition code control is bound to the active asset from the shared references.
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            ''initialize scroller value
            _scrollerValueRaw = scrollBarRaw.Value

            'We will mark this as True only for the Form_GotFocus() is called before initialize(). 
            'This situation specially occurring for the new inserted forms from AddNew().
            isFormInitialize = True

            'Prompt the user to save the data
            If UI.DebugMode And atd.com.m_Mode = Mode.Wave Then
                ' This prompt appears only in debug mode for wave data. The same default location
                ' is used for the save and for the confirmation message.
                If MessageBox.Show(MultiLang.Translate("Would you like to save the raw data to a local file?"), MultiLang.Translate("Save Raw Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim helper As New SixChannelInrushHelper()
                    If helper.SaveDataToLocalFile(atd, UI.GetDefaultFileSaveLocation()) Then
                        InformUser.Info(MultiLang.TranslateFormat("Saved file to: {0}", UI.GetDefaultFileSaveLocation()), MultiLang.Translate("File Saved"))
                    Else
                        InformUser.Exception(MultiLang.Translate("Failed to save the file"), Nothing, MultiLang.Translate("Error"))
                    End If
                End If
            End If

            ' The handler is attached last, so tab selection changes made during setup do not
            ' reach TabControl_TabIndexChanged.
            AddHandler TabControl.SelectedIndexChanged, AddressOf TabControl_TabIndexChanged

            Return True
        Catch ex As Exception
            ' The error is shown to the user and then rethrown to the caller.
            Debug.DisplayError(ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Throws if graphing fails. Cursor placement and the channel toggles only report their errors
    ''' and do not stop the refresh.
    ''' </summary>
    Private Sub RefreshChartsAndDataDisplays()
        'Graph the data in the user controls
        If Not _inrushGraphs.SixChannelInRush(chart, ChartLegend, chartRMS, chartLegendRMS, atd) Then
            Throw New Exception(MultiLang.Translate("An error occurred while graphing the Inrush data"))
        End If

        'Initialize the vertical line 
        _verticalCursor = _timeDomainHelper.GetVerticalCursor()
        _verticalCursor.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        _verticalCursor.LineStyle.Thickness = 3

        ' A new RMS helper is built after graphing so that it reads the series that were just
        ' plotted.
        _rmsHelper = New SixChannelInrushChartDataHelper(chartRMS)
        _verticalCursorRMS = _rmsHelper.GetVerticalCursor()
        _verticalCursorRMS.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

        Try
            Dim seriesRetriver = New ChartSeriesRetriever()
            Dim aDataSeries As C1.Win.C1Chart.ChartDataSeries
            ' The series label uses the channel plus one. For example, Channel 0 looks up
            ' "ABSOLUTE_PEAKS-current-peak-1", and the cursor moves to that series' first X value.
            aDataSeries = seriesRetriver.GetSeriesWithLabel(_rmsHelper.PrimaryGroupSeriesCollection, String.Format("ABSOLUTE_PEAKS-current-peak-{0}", (atd.inrush.Channel + 1)))

            _charting.MoveVerticle(_verticalCursorRMS, aDataSeries.X(0))
        Catch ex As Exception
            Debug.DisplayError(ex, "An error occurred while attempting to move the vertical cursor to the peak")
        End Try

        ' The cursor readout and the spectrum peak data are refreshed first. Then every current
        ' peak is hidden, and only the largest one is shown again.
        UpdateRMSCursorPointData()
        RefreshRMSGridSpectrumPeakData()
        _rmsHelper.HideAllCurrentPeaks()
        DetermineWhatPeakToShowBasedOnMaxValue()

        ' Channels 0 to 2 check the matching current checkbox. Any other value checks none.
        Select Case atd.inrush.Channel
            Case 0
                cbCurrent1.Checked = True
            Case 1
                cbCurrent2.Checked = True
            Case 2
                cbCurrent3.Checked = True
        End Select

        Try
            ' All six channel checkboxes are passed to ToggleChannel, the three currents first and
            ' then the three voltages.
            ToggleChannel(cbCurrent1)
            ToggleChannel(cbCurrent2)
            ToggleChannel(cbCurrent3)

            ToggleChannel(cbVoltage1)
            ToggleChannel(cbVoltage2)
            ToggleChannel(cbVoltage3)
            If atd.inrush.StartTime <> -1 Then
                InitGridDuration()
            End If
            RefreshRMSGridSpectrumPeakData()
            UpdateRMSCursorPointData()
            RefreshTimeDomainChannelAmplitudes()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the MaxY of the peak series for Current1, Current2 and Current3 and shows both the
    ''' data series and the peak series of the largest. With MaxY values 10, 12 and 11, Current2
    ''' wins at 12. A Current2 or Current3 series that cannot be read is skipped. A failure reading
    ''' Current1 is not caught here.
    ''' </summary>
    Private Sub DetermineWhatPeakToShowBasedOnMaxValue()
        _rmsHelper.HideAllCurrentPeaks()

        Dim maxPeakSeries As C1.Win.C1Chart.ChartDataSeries = _rmsHelper.GetPeakSeries(SixChannelData.Current1)
        Dim selectedChannel As SixChannelData = SixChannelData.Current1

        Dim currentPeakSeries As C1.Win.C1Chart.ChartDataSeries = Nothing

        Try
            currentPeakSeries = _rmsHelper.GetPeakSeries(SixChannelData.Current2)
            If maxPeakSeries.MaxY < currentPeakSeries.MaxY Then
                maxPeakSeries = currentPeakSeries
                selectedChannel = SixChannelData.Current2
            End If
        Catch ex As Exception

        End Try

        Try
            currentPeakSeries = _rmsHelper.GetPeakSeries(SixChannelData.Current3)
            ' This is the last comparison, so only the channel is recorded and maxPeakSeries is
            ' not updated.
            If maxPeakSeries.MaxY < currentPeakSeries.MaxY Then
                selectedChannel = SixChannelData.Current3
            End If
        Catch ex As Exception

        End Try

        _rmsHelper.GetDataSeries(selectedChannel).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        _rmsHelper.GetPeakSeries(selectedChannel).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
    End Sub

    ''' <summary>
    ''' "Full" holds the capture length, and each "x N" item holds the coefficient times N. With a
    ''' capture length of 15 the coefficient is 4, so x2 is 8 and x256 is 1024. The same item
    ''' instances go into both scale combo boxes.
    ''' </summary>
    Private Sub InitializeComboBoxData()
        'Set up the scale combo boxes
        Dim resolutionCoefficient As Integer = CalculateResolutionCoefficient(atd.inrush.CaptureLength)
        Dim item As New GuiItem(MultiLang.Translate("Full"), atd.inrush.CaptureLength)

        Dim item2 As New GuiItem(MultiLang.TranslateFormat("x {0}", 2), resolutionCoefficient * 2)
        Dim item4 As New GuiItem(MultiLang.TranslateFormat("x {0}", 4), resolutionCoefficient * 4)
        Dim item8 As New GuiItem(MultiLang.TranslateFormat("x {0}", 8), resolutionCoefficient * 8)
        Dim item16 As New GuiItem(MultiLang.TranslateFormat("x {0}", 16), resolutionCoefficient * 16)
        Dim item32 As New GuiItem(MultiLang.TranslateFormat("x {0}", 32), resolutionCoefficient * 32)
        Dim item64 As New GuiItem(MultiLang.TranslateFormat("x {0}", 64), resolutionCoefficient * 64)
        Dim item128 As New GuiItem(MultiLang.TranslateFormat("x {0}", 128), resolutionCoefficient * 128)
        Dim item256 As New GuiItem(MultiLang.TranslateFormat("x {0}", 256), resolutionCoefficient * 256)

        cboScale.Items.Add(item)
        cboScale.Items.Add(item2)
        cboScale.Items.Add(item4)
        cboScale.Items.Add(item8)
        cboScale.Items.Add(item16)
        cboScale.Items.Add(item32)
        cboScale.Items.Add(item64)
        cboScale.Items.Add(item128)
        cboScale.Items.Add(item256)

        cboScaleRMS.Items.Add(item)
        cboScaleRMS.Items.Add(item2)
        cboScaleRMS.Items.Add(item4)
        cboScaleRMS.Items.Add(item8)
        cboScaleRMS.Items.Add(item16)
        cboScaleRMS.Items.Add(item32)
        cboScaleRMS.Items.Add(item64)
        cboScaleRMS.Items.Add(item128)
        cboScaleRMS.Items.Add(item256)

        'set up the scrollbar for simple view for start/end
        _charting.SetSlider(chartRMS.ChartArea.AxisX, chartRMS.ChartGroups(atd.inrush.Spec.chGroup_Prm), scrollBarRMS, cboScaleRMS.SelectedIndex)

        _charting.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), scrollBarRaw, cboScale.SelectedIndex)

        'set up the save range
        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("1 second"), 1))
        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("5 seconds"), 5))
        cboSaveLength.Items.Add(New GuiItem(MultiLang.Translate("15 seconds"), 15))

        cboScale.SelectedIndex = 0
        cboScaleRMS.SelectedIndex = 0
        cboSaveLength.SelectedIndex = 0

        'set the selected channel on the pulldown
        'add the channels to the combobox
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 1 (V1)"), "data-V1"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 1 (I1)"), "data-I1"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 2 (V2)"), "data-V2"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 2 (I2)"), "data-I2"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Voltage 3 (V3)"), "data-V3"))
        comboBoxSelectedChannel.Items.Add(New GuiItem(MultiLang.Translate("Current 3 (I3)"), "data-I3"))

        ' The channel list alternates voltage and current, so the current for a channel sits at
        ' index Channel*2+1. Channel 0 gives 1 (I1), 1 gives 3 and 2 gives 5.
        Dim val As Integer = (atd.inrush.Channel * 2) + 1
        comboBoxSelectedChannel.SelectedIndex = val

        ' Adds 19 values, 3 through 21. SelectedIndex 3 below selects the value 6.
        For i = 3 To 21
            'cboTolerance refers to the offset from the peak of the peak (in samples)
            cboTolerance.Items.Add(i)
        Next

        cboTolerance.SelectedIndex = 3

    End Sub

    ''' <summary>
    ''' Computes captureLength / 15 * 4 in Double and converts it to Integer by rounding to the
    ''' nearest whole number. For example, 30 gives 8, and 20 gives 5.33, which becomes 5. For an
    ''' integer capture length the fraction is a multiple of 1/15, so it never lands on exactly .5.
    ''' </summary>
    Private Function CalculateResolutionCoefficient(captureLength As Integer) As Integer
        ' 15 is being used as default time base and it has 4 resolution steps (Full, 2X,4X,8X)
        Dim baseCapLenth As Double = 15
        Dim baseResolCoeff As Double = 4
        Dim resolutionCoefficient As Integer = captureLength / baseCapLenth * baseResolCoeff

        Return resolutionCoefficient
    End Function


    ''' <summary>
    ''' The two flags passed to AddTableLabel choose tables, labels or both. The matching clear
    ''' buttons remove grid columns, chart labels or both.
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

    ''' <summary>
    ''' Keeps the first four spectrum grid columns and removes every column after them. With 7
    ''' columns, 3 are removed starting at index 4. With exactly four columns, nothing is removed.
    ''' </summary>
    Private Sub ClearUserTables()
        Try
            Dim columns As FarPoint.Win.Spread.Columns = Me.gridSpectrum.ActiveSheet.Columns
            Dim num1 As Short = CShort(columns.Count)
            Dim num2 As Integer = num1 - 4

            If num2 <> 0 Then
                columns.Remove(4, num2)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Exception(MultiLang.Translate("Unable to clear the data."), Nothing, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until isFormInitialize is set near the end of FormInitialize, so early state
    ''' changes never touch _verticalCursorRMS. The cursor buttons are enabled only while the box is
    ''' checked.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(sender As Object, e As EventArgs) Handles chkVerticle.CheckStateChanged
        If (Me.isFormInitialize = True) Then
            Dim check As Boolean = sender.Checked
            Dim showStatus As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            If check = True Then
                showStatus = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End If
            _verticalCursorRMS.Display = showStatus
            cmdAddBoth.Enabled = check
            cmdAddLabels.Enabled = check
            cmdAddTables.Enabled = check
            cmdLeft.Enabled = check
            cmdRight.Enabled = check
            cmdFindPeak.Enabled = check
            cmdStart.Enabled = check
            cmdEnd.Enabled = check

        End If
    End Sub

    ''' <summary>
    ''' True sets the start-up point and False sets the end. See SetStartUpDuration.
    ''' </summary>
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        SetStartUpDuration(True)
    End Sub

    Private Sub cmdEnd_Click(sender As Object, e As EventArgs) Handles cmdEnd.Click
        SetStartUpDuration(False)
    End Sub

    ''' <summary>
    ''' Estimates the start-up from the RMS series of the selected current channel. Only on success
    ''' is the start-up and duration written through SaveInRushData and the data marked unsaved.
    ''' Errors are only displayed.
    ''' </summary>
    Private Sub EstimateStartUp()
        Dim success As Boolean
        Try
            Dim currentSpan = _rmsHelper.GetDataSeries(GetCorrectCurrentSelectedChannel())
            success = inrushCalcs.calcEstimateStartUp(currentSpan)

            If success Then
                Dim save = New SaveInRushData(atd)
                save.Update_InRush_StartUp_Duration()
                setDataSaved(atd, False)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills column 1 with start time, start amplitude, end time (start plus duration) and
    ''' duration. "#.00" drops a leading zero, so 0.5 is shown as ".50".
    ''' </summary>
    Private Sub InitGridDuration()
        Try
            With gridDuration.ActiveSheet
                .Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
                .Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")
                .Cells(2, 1).Text = Format(atd.inrush.StartTime + atd.inrush.Duration, "#.00")
                .Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")
            End With
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
#End Region

#Region "Form Properties"
    ''' <summary>
    ''' SetReportTitle reads assemblyLocation during FormInitialize, so this must be set before that
    ''' call to affect the title.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Only the reference is stored. ByRef has no further effect here.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            _report = value
        End Set
    End Property

    Public WriteOnly Property setCursorName() As String
        Set(ByVal value As String)
            _cursorName = value
        End Set
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected form and sets the active form selection group.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        UI.openFormData.selectedForm = GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Every method in this form reads atd, so replacing it changes the data they all use.
    ''' </summary>
    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Always False.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

End Class
