' Drives the eccentricity spectrum form's chart and grids: choosing a window function, toggling
' series patterns and markers, moving a vertical line to a peak above the alarm level, and filling
' the test-data grid. After a successful recalculation, WindowsFunctionChanged redraws the
' spectrum. It then re-binds the cached series fields (I1–I3, alarm, alert, vertical line and
' three legend series) from the primary chart group, so later code works on the newest series.
' DisplayChanged does the same re-binding without recalculating, and also restores the scale
' selector, slider and probe label. Grid output always passes through DisplayGridTestData, which
' fills the RMS and percent-of-FLA rows and then hands the speed and eccentricity frequency rows
' to DisplayGridTestDataSpeedAndEccenFreq.
Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.ActiveTestData

Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    'Graphs


    Private Function iterateTest(ByRef currentIndex As Integer, ByVal s As C1.Win.C1Chart.ChartDataSeries) As Boolean
        ' Examines one point of the I1 series. If it lies in the frequency window and above the
        ' alarm series' maximum, the point is appended to s. When the next point falls below that
        ' level, the vertical line is moved to the peak found around MidX.
        Dim iterateCount As Integer, LeftX As Double, RightX As Double, MidX As Double, MaxY As Double, x As Double, y As Double

        LeftX = 0
        MidX = 0
        RightX = 0
        ' MaxY starts at I1's lowest value, so the point under test becomes MidX unless its Y
        ' equals that minimum.
        MaxY = cLineChart_I1.MinY()
        x = cLineChart_I1.X(currentIndex)
        y = cLineChart_I1.Y(currentIndex)

        ' Both bounds are exclusive: x = 60 passes, x = 59 or 2500 does not.
        If x > 59 And x < 2500 Then
            If y > cLineChart_Alarm.MaxY Then

                s.X.Add(x)
                s.Y.Add(y)

                Dim leftNeighbor_X, leftNeighbor_Y, rightNeighbor_X, rightNeighbor_Y As Double

                ' Reads indices currentIndex - 1 and currentIndex + 1 directly, so currentIndex
                ' must be neither the first nor the last point of I1.
                leftNeighbor_X = cLineChart_I1.X(currentIndex - 1)
                leftNeighbor_Y = cLineChart_I1.Y(currentIndex - 1)
                rightNeighbor_X = cLineChart_I1.X(currentIndex + 1)
                rightNeighbor_Y = cLineChart_I1.Y(currentIndex + 1)

                LeftX = leftNeighbor_X

                If y > MaxY Then
                    MidX = x
                    MaxY = y
                End If


                ' The right neighbour dropping below the alarm level marks the end of the peak.
                ' LeftX..RightX then brackets the point.
                If rightNeighbor_Y < cLineChart_Alarm.MaxY Then
                    RightX = rightNeighbor_X

                    ' Harmonic positions step by twice the carrier frequency: MidX 120 with
                    ' CarrierFreq 50 gives 220, 320 and 420, each searched with width 1.
                    For iterateCount = 1 To 3

                        Dim nextMidX As Double = MidX + (iterateCount * (2 * atd.eccen.CarrierFreq))
                        Dim primarySeries As ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList(0)
                        Dim peakX As Double = _chartingRef.GetPeakAtX(primarySeries, nextMidX, 1)
                        Dim stringMidX As String = ""

                    Next

                    Dim cc As ChartDataSeriesCollection = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList

                    ' Half the span between the left and right neighbours of the peak point,
                    ' e.g. LeftX 118 and RightX 122 give 2. This is the search width for the peak
                    ' that the vertical line moves to.
                    Dim middleX As Double = (RightX - LeftX) / 2
                    ' Searches the first series of the primary group around MidX. With LeftX 118
                    ' and RightX 122 the width is 2.
                    Dim xp As Double = _chartingRef.GetPeakAtX(cc(0), MidX, middleX)

                    _chartingRef.MoveVerticle(cLineChart_VLine, xp)

                    MaxY = cLineChart_I1.MinY()
                End If

            End If
        End If
    End Function

    Private Sub EccenManualMenu_click(sender As Object, e As EventArgs)
        CalcEccentricity(True)
    End Sub

    Private Sub windowFunctionChange(selection As System.Windows.Forms.ToolStripMenuItem, windowFunction As Integer)
        Try

            ' Clicking the item that is already checked does nothing, so no recalculation or save
            ' happens.
            If selection.Checked Then Return
            ' Radio-style behaviour: every sibling in the owning menu is unchecked before the
            ' selection is checked.
            For Each itm As System.Windows.Forms.ToolStripMenuItem In selection.Owner.Items
                itm.Checked = False
            Next
            selection.Checked = True

            ' The new window function is stored on the test data before the spectrum is
            ' recalculated.
            atd.eccen.WindowsFunction = windowFunction
            ' The setting is saved, the data marked unsaved, harmonics unchecked and table labels
            ' cleared only when recalculation succeeds.
            If Me.WindowsFunctionChanged() Then
                Dim saveData As New SaveEccentricityData(atd)
                saveData.Update_Eccen_WinFunctions()
                setDataSaved(atd, False)
                HarmonicsMenu.Checked = False
                ClearTableLabel(True, False)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Flips Checked. The pattern and marker handlers call this first and then apply the new state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As System.Windows.Forms.ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Private Sub ShowPatternsMenu_Click(sender As System.Object, e As System.EventArgs)
        Call changeMenuButtonCheck(ShowPatternsMenu)
        ' Chart and legend get identical arguments so the legend's appearance matches the plotted
        ' series.
        _chartingRef.SetPatternUse(chart, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(Me.ChartLegend, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        Me.ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(sender As System.Object, e As System.EventArgs)
        Call changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(Me.ChartLegend, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        Me.ChartLegend.Refresh()
    End Sub

    Public WriteOnly Property ReturnDialogInput() As String
        Set(ByVal Value As String)
            ' Stores the value in _dialogInputResult; the property can only be written.
            _dialogInputResult = Value
        End Set
    End Property

    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        ' The target form is identified by the Text of the clicked item, read late-bound from
        ' sender.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Child forms are released only when the CloseAll flag is set.
        If atd.com.CloseAll Then
            ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    Private Function WindowsFunctionChanged() As Boolean
        Try
            ' A False result skips the redraw and returns False; any exception also returns False.
            If _eccenObj.CalcSpectrum(False, True, False, False, Nothing) Then
                _eccenGraphs.Spectrum(chart, Me.ChartLegend, atd)
                Dim col As ChartDataSeriesCollection = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
                cLineChart_I1 = col(0)
                cLineChart_I2 = col(1)
                cLineChart_I3 = col(2)
                cLineChart_Alarm = col(3)
                cLineChart_Alert = col(4)
                ' The vertical line is series 6; series 5 is not bound here.
                cLineChart_VLine = col(6)
                Dim colLegend As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = colLegend(0)
                cLinelegend_I2 = colLegend(1)
                cLinelegend_I3 = colLegend(2)
                ' The horizontal slider is set from the stored ScaleIndex, so the view keeps its
                ' scale after recalculation.
                _chartingRef.SetSlider(chart.ChartArea.AxisX,   chart.ChartGroups(atd.eccen.Spec.chGroup_Prm),   ScrollHChart,   atd.eccen.Spec.ScaleIndex)
                setLinesToShow()
                ' Passing False keeps the existing grid row indices, so DisplayGridTestData must
                ' already have run once with True.
                DisplayGridTestData(False)
                DisplayGridSpectrum(True)
                Return True 'Valid Data Entered on Screen
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub DisplayChanged()
        Try
            _eccenGraphs.Spectrum(chart, Me.ChartLegend, atd)
            Dim col As ChartDataSeriesCollection = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = col(0)
            cLineChart_I2 = col(1)
            cLineChart_I3 = col(2)
            cLineChart_Alarm = col(3)
            cLineChart_Alert = col(4)
            cLineChart_VLine = col(6)
            Dim colLegend As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = colLegend(0)
            cLinelegend_I2 = colLegend(1)
            cLinelegend_I3 = colLegend(2)
            setLinesToShow()
            ' Besides re-binding, this restores the scale combo box and refreshes the
            ' probe-setting label and chart info. Exceptions are swallowed, leaving the form as it
            ' was.
            cboScale.SelectedIndex = atd.eccen.Spec.ScaleIndex
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart, atd.eccen.Spec.ScaleIndex)
            DisplayGridTestData(False)
            DisplayGridSpectrum(True)
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.eccen.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub setLinesToShow()
        ' Checkbox order: alarms first, then I1, I2, I3.
        Dim chk() As System.Windows.Forms.CheckBox = {chkAlarms, chkI1, chkI2, chkI3}
        Dim i As Short
        For i = 0 To chk.GetUpperBound(0)
            Call ChgSeriesStatus(chk(i))
            Call ChgSeriesStatus(chk(i))
        Next i
    End Sub

    Private Sub InitializeNamePlateData()
        Try
            Dim Panel As Panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
            ' The spread grid is taken as the first control of the created panel.
            gridNamePlate = Panel.Controls(0)
            Me.PanelNP.Controls.Add(Panel)
            Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub DisplayGridTestData(ByVal initialize As Boolean)
        Dim si As FarPoint.Win.Spread.SheetView
        Try

            si = gridTestData.ActiveSheet

            ' Row layout in column 1: RMS at rows 2–4, percent of FLA at 6–8, speed at 10,
            ' eccentricity frequency at 11.
            If initialize Then
                gr_RMS_I1 = 2
                gr_RMS_I2 = 3
                gr_RMS_I3 = 4
                gr_FLA_I1 = 6
                gr_FLA_I2 = 7
                gr_FLA_I3 = 8
                gr_Speed = 10
                gr_EccFreq = 11
            End If

            si.Cells(gr_RMS_I1, 1).Text = Format(atd.eccen.CurrentTotRMS1, "#.00")
            si.Cells(gr_RMS_I2, 1).Text = Format(atd.eccen.CurrentTotRMS2, "#.00")
            si.Cells(gr_RMS_I3, 1).Text = Format(atd.eccen.CurrentTotRMS3, "#.00")
            ' Percent of FLA = RMS / FLA * 100, e.g. RMS 12.5 with FLA 50 gives "25.00". With FLA
            ' zero these rows keep their previous text.
            If Not atd.com.m_NPFLA = 0 Then
                si.Cells(gr_FLA_I1, 1).Text = Format(atd.eccen.CurrentTotRMS1 / atd.com.m_NPFLA * 100, "#.00")
                si.Cells(gr_FLA_I2, 1).Text = Format(atd.eccen.CurrentTotRMS2 / atd.com.m_NPFLA * 100, "#.00")
                si.Cells(gr_FLA_I3, 1).Text = Format(atd.eccen.CurrentTotRMS3 / atd.com.m_NPFLA * 100, "#.00")
            End If

            DisplayGridTestDataSpeedAndEccenFreq()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub DisplayGridTestDataSpeedAndEccenFreq()
        Dim si As FarPoint.Win.Spread.SheetView = gridTestData.ActiveSheet
        Select Case atd.eccen.Speed_lc_status
            Case LCStatus.Complete
                ' Zero is written as "0" because the "#.00" format would render it as ".00".
                If atd.eccen.Speed <> 0.0 Then si.Cells(gr_Speed, 1).Text = Format(atd.eccen.Speed, "#.00") Else si.Cells(gr_Speed, 1).Text = "0"
                If atd.eccen.EccenFreq <> 0.0 Then si.Cells(gr_EccFreq, 1).Text = Format(atd.eccen.EccenFreq, "#.00") Else si.Cells(gr_EccFreq, 1).Text = "0"
            ' For any status other than Complete, both rows show translated text from the "Alert
            ' Alarm" component. The speed row uses the Speed value as the lookup key; the
            ' frequency row uses the key 2.
            Case Else
                With UI.getComponentRef("Alert Alarm")
                    Dim exeMsg As Object = Nothing
                    si.Cells(gr_Speed, 1).Text = Global.belmemex.util.MultiLang.Translate(.lookupException(atd.eccen.Speed, exeMsg))
                    si.Cells(gr_EccFreq, 1).Text = Global.belmemex.util.MultiLang.Translate(.lookupexception(2, exeMsg))
                End With
        End Select
    End Sub

End Class
