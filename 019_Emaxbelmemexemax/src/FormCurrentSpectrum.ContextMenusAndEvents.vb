' Handles the user-facing side of the current-spectrum form: it records chart and graph metadata,
' manages the show-all/graph-only context menu, reacts to grid, key and button events, and draws
' swirl-effect markers on the chart. Chart metadata lives in atd.RotEval.Spec.dsChartXML;
' AddGraphInfo creates the GraphInfo row that UpdateGraphInfo later edits. ShowSwirlEffect is
' reached from the swirl checkbox and the speed-selection button and always clears its old markers
' first. The resize handler saves axis tick units when the form is maximized and restores them
' when it returns to normal.
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.util
Imports belmemex.util
Imports ZenroLin.belmemex.emax

Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Variables"


#End Region
    ''' <summary>
    ''' Writes the probe setting and health level into the chart metadata; any failure is swallowed,
    ''' so a missing table leaves the chart without these entries.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            Call _chartingRef.AddChartInfo(Me.atd.RotEval.Spec.dsChartXML, Me.lblProbeSetting.Text, Me.lblValProbeSetting.Text, "", True)

            ' An ID of -1 means no health level is set, so the raw ID is shown without the health
            ' colour.
            If atd.com.m_HealthLevelID <> -1 Then
                Call _chartingRef.AddChartInfo(Me.atd.RotEval.Spec.dsChartXML, MultiLang.Translate("Health Level"), Me.ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                Call _chartingRef.AddChartInfo(Me.atd.RotEval.Spec.dsChartXML, MultiLang.Translate("Health Level"), Me.ConditionCodeControl1.HealthLevelID, "", True)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends the GraphInfo row that UpdateGraphInfo later edits as row 0, so this must run before
    ''' any scale change; Scale starts empty and the display name comes from the first
    ''' DataAnalysis_Report row.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim tbl As DataTable = Me.atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")
            Dim ds As DataSet = _reportRef.getReportLabelDef
            Dim row As DataRow
            row = tbl.NewRow
            row("ShowGraph") = "True"
            row("Name") = "Current Spectrum"
            row("Type") = "XYPlot"
            row("Displayed_Data") = ""
            row("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            row("Scale") = ""
            tbl.Rows.Add(row)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub UpdateGraphInfo()
        Try
            Dim tbl As DataTable = Me.atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")

            ' Index 0 of cboScale is stored as an empty Scale; any other choice stores the
            ' selected item itself.
            If cboScale.SelectedIndex = 0 Then
                tbl.Rows(0).Item("Scale") = ""
            Else
                tbl.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If

        Catch ex As Exception

        End Try
    End Sub
#Region "context menu"
    ''' <summary>
    ''' Sets the initial checked state to match a fully shown form. MenuShowAll and
    ''' MenuShowGraphOnly rely on these flags to avoid resizing twice, so this should run before
    ''' either is used.
    ''' </summary>
    Public Sub AddContextMenus()
        'Create dynamic menu items
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            ' Assigning a new menu to the field also connects showGraphMenu_Popup, because that
            ' handler is bound to the field with Handles.
            showGraphMenu = New ContextMenu()

            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' The early exit keeps the width and height from being enlarged twice. Adding back the same
    ''' panel sizes that MenuShowGraphOnly subtracted brings the form back to its earlier size.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then
            Exit Sub
        End If

        Me.PanelTop.Visible = True
        Me.PanelBottom.Visible = True
        Me.PanelRight.Visible = True
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True

        Width = Width + PanelRight.Width
        Height = Height + (PanelTop.Height + PanelBottom.Height)
    End Sub
    ''' <summary>
    ''' Hides the three side panels and shrinks the form by their sizes. The Checked guard makes a
    ''' repeated click a no-op, so the size is reduced only once per switch.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then
            Exit Sub
        End If

        Me.PanelTop.Visible = False
        Me.PanelBottom.Visible = False
        Me.PanelRight.Visible = False
        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False

        Width = Width - PanelRight.Width
        Height = Height - (PanelTop.Height + PanelBottom.Height)
    End Sub
    Private Sub ctxtMenuShowAll_Click(sender As Object, e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
#End Region
    Private Sub gridSpectrum_MouseEnter(sender As Object, e As System.EventArgs) Handles gridSpectrum.MouseEnter
        gridSpectrum.Select()
    End Sub
    ''' <summary>
    ''' Only left double-clicks on columns after the third open the cursor dialog. Row 0 of the
    ''' clicked column holds the cursor name that is passed in.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Left And e.Column > 2 Then 'only if left mouse was pressed
                Dim c As Int16 = e.Column
                With gridSpectrum.ActiveSheet
                    _cursorName = .Cells(0, c).Text
                    Dim oCursor = New formCursorInterface()
                    oCursor.FormInitialize(Me, _cursorName)

                    oCursor.ShowDialog()

                    ' On OK the header cell is rewritten from _cursorName, so any value the dialog
                    ' stores there through the form reference it received becomes the new header.
                    If oCursor.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        .Cells(0, c).Text = _cursorName
                    End If
                    oCursor.Dispose()
                    oCursor = Nothing
                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub gridSpectrum_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellClick
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)


    End Sub
    Private Sub grpShowLines_Enter(sender As Object, e As EventArgs) Handles grpShowLines.Enter

    End Sub
    ''' <summary>
    ''' Setting Handled stops other handling of the two cursor keys. If both settings name the same
    ''' key, the right move wins because it is tested first.
    ''' </summary>
    Private Sub FormCurrentSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim key As Keys = Me.MoveCursorLeftKey
        Dim key2 As Keys = Me.MoveCursortRightKey

        If e.KeyCode = key2 Or e.KeyCode = key Then
            e.Handled = True

            If e.KeyCode = key2 Then
                Me.MoveCursor("right")
            ElseIf e.KeyCode = key Then
                Me.MoveCursor("left")
            Else
                'do nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marker positions depend on atd.RotEval.Speed, so the swirl markers are redrawn after a new
    ''' speed is chosen.
    ''' </summary>
    Private Sub cmdSelectSpeed_Click(sender As Object, e As System.EventArgs) Handles cmdSelectSpeed.Click
        Me.SelectSpeed(False, True)
        ShowSwirlEffect(cbSwirlEffect.Checked)
    End Sub
    ''' <summary>
    ''' Resets the horizontal scroll and turns harmonics on before focusing on the 5th harmonic.
    ''' Errors are shown to the user instead of being rethrown.
    ''' </summary>
    Private Sub btn5thHarmonic_Click(sender As Object, e As EventArgs) Handles btn5thHarmonic.Click
        Try
            _chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm), ScrollHChart)

            Me._harmonicsMenu.Checked = False
            Me.showHarmonics(True)

            Call RotEvalGraph.DisplayAndFocusOn5thHarmonic(Me.chart, _chartingRef, Me.atd, Me.atd.RotEval.Spec.ScaleIndex)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("An error occurred while moving to the 5th Harmonic"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnLineFrequency_Click(sender As Object, e As EventArgs) Handles btnLineFrequency.Click
        Try
            ' CInt rounds the frequency to the nearest whole number before centring, so 59.6
            ' centres on 60.
            Call RotEvalGraph.CenterOnPoint(Me.chart, _chartingRef, Me.atd, CInt(Me.atd.RotEval.Spec.MaxAmpFreq1_Spectrum))

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("An error occurred while moving to the Line Frequency"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Removes any earlier swirl markers by tag, so repeated calls never stack them. With show
    ''' False it stops there. Otherwise it places one red square per harmonic 1 to 3 on the selected
    ''' current trace.
    ''' </summary>
    Private Sub ShowSwirlEffect(ByVal show As Boolean)
        Try
            RotEvalGraph.RemoveSeriesWithTag(chart, SWIRL_TAG)

            If Not show Then
                Exit Sub
            End If

            Dim chIndex As Integer
            Dim xVal2_Swirl As Long
            Dim max_X As Double
            Dim numDataPoints As Long
            Dim divisor As Single
            Dim poles As Single

            chIndex = -1

            ' When more than one trace is checked, the first in I1, I2, I3 order is used.
            If chkI1.Checked Then
                chIndex = 0
            ElseIf chkI2.Checked Then
                chIndex = 1
            ElseIf chkI3.Checked Then
                chIndex = 2
            End If

            ' In auto-test mode, an invalid speed status clears the checkbox without a message
            ' while isFormInitialize is False. Clearing the box fires CheckedChanged, which at
            ' most calls this method with False and only removes markers.
            If atd.com.isAutoTest Then
                If Not Me.isFormInitialize Then
                    If atd.RotEval.Speed_lc_status <> 0 Then
                        cbSwirlEffect.Checked = False
                        Exit Sub
                    End If
                End If
            End If

            If atd.RotEval.Speed_lc_status <> 0 Then
                InformUser.Info(MultiLang.Translate("The speed captured was not valid, as a result, the swirl effect cannot be displayed on the graph."), MultiLang.Translate("Invalid Speed"))
                cbSwirlEffect.Checked = False
                Exit Sub
            End If

            If atd.RotEval.Speed < 0 Then
                InformUser.Info(MultiLang.Translate("The speed selected is not valid, as a result, the swirl effect cannot be displayed on the graph."), MultiLang.Translate("Invalid Speed"))
                cbSwirlEffect.Checked = False
                Exit Sub
            End If

            If Not chIndex = -1 Then
                max_X = chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm).ChartData.MaxX
                numDataPoints = chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm).ChartData(chIndex).X.Length
                ' Converts a frequency into a sample index. For example, 4096 points over a
                ' maximum X of 1024 gives a divisor of 4, so a swirl frequency of 58 maps to index
                ' 232.
                divisor = numDataPoints / max_X
                poles = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
                ' The variable named poles holds MaxAmpFreq1_Spectrum. When it is zero, no markers
                ' are drawn and no message is shown.
                If poles = 0 Then
                    Exit Sub
                End If

                Dim xArray(0) As Single
                Dim yArray(0) As Single

                Dim isPseries As Boolean = DataTechType.IsPSeries(Me.atd.com, UI)
                Dim isPseriesSpeedOver149 As Boolean = isPseries
                Dim scale As Double = 0.99785
                ' A sample frequency below 1200 leaves the scale factor at 1.0, so the correction
                ' below has no effect there.
                If (atd.RotEval.SampFreq < 1200) Then
                    scale = 1.0 ' Scaling factor for the no filter condition
                End If

                Dim speedOver149 As Single = atd.RotEval.Spec.MaxAmpFreq1_Spectrum * 5

                For harm As Integer = 1 To 3
                    Dim cd2_Swirl As C1.Win.C1Chart.ChartDataSeries
                    cd2_Swirl = New C1.Win.C1Chart.ChartDataSeries
                    cd2_Swirl.Tag = SWIRL_TAG
                    cd2_Swirl.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                    cd2_Swirl.LegendEntry = False
                    cd2_Swirl.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Square
                    cd2_Swirl.SymbolStyle.Size = 20
                    cd2_Swirl.SymbolStyle.Color = Color.Red

                    ' The result goes into a Long, so the scaled frequency is rounded to a whole
                    ' sample index.
                    xVal2_Swirl = _rotEvalCalculations.CalcSwirlEffect(atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, harm, atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * divisor
                    ' The scale factor is applied only for P-series data where
                    ' MaxAmpFreq1_Spectrum is at least 150.
                    If (isPseriesSpeedOver149) Then
                        If (poles >= 150) Then
                            xVal2_Swirl = xVal2_Swirl * scale
                        End If
                    End If

                    ' Indexes past the last sample are skipped, so that harmonic gets no marker.
                    ' The marker copies the X and Y of the trace at that index and goes into the
                    ' secondary chart group.
                    If xVal2_Swirl <= chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm).ChartData(chIndex).X.Length - 1 Then
                        xArray(0) = chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm).ChartData(chIndex).X(xVal2_Swirl)
                        yArray(0) = chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Prm).ChartData(chIndex).Y(xVal2_Swirl)

                        cd2_Swirl.X.CopyDataIn(xArray)
                        cd2_Swirl.Y.CopyDataIn(yArray)

                        chart.ChartGroups(Me.atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList.Add(cd2_Swirl)
                    End If
                Next
            Else
                MessageBox.Show(MultiLang.Translate("You must first select a spectrum."), MultiLang.Translate("Select Spectrum"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to display the pole pass frequency lines."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Responds only when isFormInitialize is set. sender.checked is read late-bound from the
    ''' checkbox.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles cbSwirlEffect.CheckedChanged
        If isFormInitialize Then
            ShowSwirlEffect(sender.checked)
        End If
    End Sub

    ''' <summary>
    ''' Saves through SaveRotorEvaluationData and returns False whatever the save did.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveRotorEvaluationData(Me.atd))

        Return False
    End Function

    Private Sub FormCurrentSpectrum_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Works only on real state changes, and _lastWindowState is updated only here. After
        ' Maximized, then Minimized, then Normal, the last state is Minimized, so the saved units
        ' are not restored.
        If Me.WindowState <> Me._lastWindowState Then
            If Me.WindowState = FormWindowState.Maximized AndAlso Me._lastWindowState = FormWindowState.Normal Then
                If Not Me.chart Is Nothing Then
                    Me._prevXMajor = Me.chart.ChartArea.AxisX.UnitMajor
                    Me._prevXMinor = Me.chart.ChartArea.AxisX.UnitMinor
                    Me._prevYMajor = Me.chart.ChartArea.AxisY.UnitMajor
                    Me._prevYMinor = Me.chart.ChartArea.AxisY.UnitMinor
                    Me._prevY2Major = Me.chart.ChartArea.AxisY2.UnitMajor
                    Me._prevY2Minor = Me.chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            ' Puts back the tick units saved when the form was maximized, then sets the axes to
            ' automatic major, minor and origin and repaints.
            If Me.WindowState = FormWindowState.Normal AndAlso Me._lastWindowState = FormWindowState.Maximized Then
                If Not Me.chart Is Nothing Then
                    Me.chart.ChartArea.AxisX.UnitMajor = Me._prevXMajor
                    Me.chart.ChartArea.AxisX.UnitMinor = Me._prevXMinor
                    Me.chart.ChartArea.AxisY.UnitMajor = Me._prevYMajor
                    Me.chart.ChartArea.AxisY.UnitMinor = Me._prevYMinor
                    Me.chart.ChartArea.AxisY2.UnitMajor = Me._prevY2Major
                    Me.chart.ChartArea.AxisY2.UnitMinor = Me._prevY2Minor
                    Me.chart.ChartArea.AxisX.AutoMajor = True
                    Me.chart.ChartArea.AxisX.AutoMinor = True
                    Me.chart.ChartArea.AxisX.AutoOrigin = True
                    Me.chart.ChartArea.AxisY.AutoMajor = True
                    Me.chart.ChartArea.AxisY.AutoMinor = True
                    Me.chart.ChartArea.AxisY.AutoOrigin = True
                    Me.chart.ChartArea.AxisY2.AutoMajor = True
                    Me.chart.ChartArea.AxisY2.AutoMinor = True
                    Me.chart.ChartArea.AxisY2.AutoOrigin = True

                    Me.Update()
                    Me.Refresh()
                End If
            End If
            Me._lastWindowState = Me.WindowState
        End If
    End Sub
End Class
