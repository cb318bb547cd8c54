Option Explicit On

Imports C1.Win.C1Chart
Imports ZenroLin
Imports ZenroLin.Simplified
Imports belmemex.VibUtility


Imports Emax.belmemex.periph
Imports Emax.belmemex.util
Imports belmemex.engr
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class EccentricitySpectrumForm
	Inherits ClsFormControlUtil
	Implements ISaveTestData
	Implements ZenroLin.Simplified.IFormStackable
#Region "   -  - - - - - - Properties - - - - - -   -  "

	Public WriteOnly Property ReturnDialogInput() As String
		Set(value As String)
			_dialogInputResult = value
		End Set
	End Property

#End Region
#Region "   -  - - - - - - Constants - - - - - -   -  "


#End Region
#Region "   -  - - - - - -  Methods - - - - - -   -  "
	Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		ClsFormControlUtil.SendFormToFront(atd, sender.text)
	End Sub
	Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
		FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
	End Sub
	Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
		' Child forms are released only when CloseAll is set.
		If atd.com.CloseAll Then
			FormControlSharedMethods.ReleaseChildren(atd)
		End If
	End Sub

	Public Sub showForm()
		Me.Show()
	End Sub

	'function to toggle the menu item button 
	Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
		With menuitem
			If .Checked Then
				.Checked = False
			Else
				.Checked = True
			End If
		End With
	End Sub

#Region "   -  - - - - - - Graph Area - - - - - -   -  "

	'checks the menuitem that is being clicked, and unchecks the other menu items.
	'calls the function that changes the windows function. removes the highlighting 
	'out of date message on the harmonics tab, and clears the harmonics from the tab menu
	'and removes the peak labels from the graph.
	Private Sub windowFunctionChange(ByVal selection As ToolStripMenuItem, ByVal windowFunction As Integer)

		Try 'change to window functions1
			' Picking the function that is already checked does nothing, so no recalculation
			' or save happens.
			If selection.Checked Then
				Exit Sub
			End If
			'make sure all of the other windows are clear
			For Each button As ToolStripMenuItem In selection.Owner.Items
				' Every item in the owning menu must be a ToolStripMenuItem, or this loop
				' fails on the cast.
				button.Checked = False
			Next
			selection.Checked = True
			atd.eccen.WindowsFunction = CShort(windowFunction)
			'Funcion changes the graph
			If WindowsFunctionChanged() Then
				'Save the new window function to database.
				'Updating and window function will cause the spectrum to be cleared. So we just update the window function.
				Dim EccenSpectrumData As New SaveEccentricityData(atd)
				EccenSpectrumData.Update_Eccen_WinFunctions()
				' Only a successful recalculation marks the test data as unsaved.
				FormControlSharedMethods.setDataSaved(atd, False)
				'removes the highliting on harmonics group as out of date  
				HarmonicsMenu.Checked = False
				'clear the harmonics and peak labels from the graph
				ClearTableLabel(True, False)
			End If
		Catch ex As Exception
			Throw ex
		End Try

	End Sub
	'This function will check/uncheck the menuitem to show the patterns
	Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		'Check/uncheck the button
		changeMenuButtonCheck(ShowPatternsMenu)
		'Toggle the patterns for the primary chart and the secondary legend
		_chartingRef.SetPatternUse(chart, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
		_chartingRef.SetPatternUse(ChartLegend, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
		'Refresh plot of data on charts
		chart.Refresh()
		ChartLegend.Refresh()
	End Sub
	'This function will check/uncheck the menuitem to show the markers
	Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		'Check/uncheck the button
		changeMenuButtonCheck(ShowMarkersMenu)
		'Toggle the markers for the primary chart and the secondary legend
		_chartingRef.SetMarkerUse(chart, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
		_chartingRef.SetMarkerUse(ChartLegend, atd.eccen.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
		'Refresh plot of data on charts
		chart.Refresh()
		ChartLegend.Refresh()
	End Sub

	'Recalculates the spectrum and redraws the charts after the window function changed
	Private Function WindowsFunctionChanged() As Boolean
		Try
			' If the recalculation fails, the function falls through and returns False, so
			' nothing is saved and the labels stay as they are.
			If _eccenRef.CalcSpectrum(False, True, False, False, Nothing) Then
				_eccenGraphs.Spectrum(chart, ChartLegend, atd)
				Dim chartSeries, legendSeries As ChartDataSeriesCollection
				' Series references are re-read after Spectrum redraws the chart, because
				' cached series from the previous plot no longer belong to it. Index 5 is not
				' bound here.
				chartSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
				cLineChart_I1 = chartSeries(0)
				cLineChart_I2 = chartSeries(1)
				cLineChart_I3 = chartSeries(2)
				cLineChart_Alarm = chartSeries(3)
				cLineChart_Alert = chartSeries(4)
				cLineChart_VLine = chartSeries(6)
				legendSeries = ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
				cLinelegend_I1 = legendSeries(0)
				cLinelegend_I2 = legendSeries(1)
				cLinelegend_I3 = legendSeries(2)
				_chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart, atd.eccen.Spec.ScaleIndex)
				setLinesToShow()
				' False keeps the grid row indices set by an earlier initializing call;
				' without that call every row index is 0.
				DisplayGridTestData(False)
				DisplayGridSpectrum(True)
				Return True
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

	'Redraws the charts and refreshes the grids and chart information
	Public Sub DisplayChanged()
		' Errors are passed on to the caller, since a failure partway leaves the charts and
		' grids partly updated.
		Try
			_eccenGraphs.Spectrum(chart, ChartLegend, atd)
			Dim chartSeries, legendSeries As ChartDataSeriesCollection
			chartSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
			cLineChart_I1 = chartSeries(0)
			cLineChart_I2 = chartSeries(1)
			cLineChart_I3 = chartSeries(2)
			cLineChart_Alarm = chartSeries(3)
			cLineChart_Alert = chartSeries(4)
			cLineChart_VLine = chartSeries(6)
			legendSeries = ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
			cLinelegend_I1 = legendSeries(0)
			cLinelegend_I2 = legendSeries(1)
			cLinelegend_I3 = legendSeries(2)
			setLinesToShow()
			cboScale.SelectedIndex = atd.eccen.Spec.ScaleIndex
			_chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart, atd.eccen.Spec.ScaleIndex)
			DisplayGridTestData(False)
			DisplayGridSpectrum(True)
			lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.eccen.ProbeSetting), Nothing)
			_chartingRef.EditChartInfo(atd.eccen.Spec.dsChartXML, "", lblValProbeSetting.Text, "", True)
		Catch ex As Exception
			Throw
		End Try
	End Sub

	'Applies the line check boxes to the chart series
	Private Sub setLinesToShow()
		' Every box is passed to ChgSeriesStatus twice in a row.
		Dim checkBoxes() As CheckBox = {chkAlarms, chkI1, chkI2, chkI3}
		For index As Short = 0 To CShort(checkBoxes.GetUpperBound(0))
			ChgSeriesStatus(checkBoxes(index))
			ChgSeriesStatus(checkBoxes(index))
		Next
	End Sub
#End Region
	''' <summary>
	''' Scans one point of the I1 series for a peak above the alarm line. The neighbours at
	''' currentIndex - 1 and + 1 are read, so the caller must keep currentIndex between 1 and
	''' the point count minus 2. Returns False on every path, so callers get no signal from the
	''' return value.
	''' </summary>
	Private Function iterateTest(ByRef currentIndex As Integer, ByVal s As C1.Win.C1Chart.ChartDataSeries) As Boolean
		Dim x0 As Double = 0
		Dim x2 As Double = 0
		Dim i1 As Double = 0
		Dim max1 As Double = cLineChart_I1.MinY  'initialize max to the minimum possible data value
		Dim x1 As Double = CDbl(cLineChart_I1.X(currentIndex))
		Dim y1 As Double = CDbl(cLineChart_I1.Y(currentIndex))

		' Only points strictly between 59 and 2500 on the x axis are considered; values at
		' either bound are skipped.
		If x1 > 59 And x1 < 2500 Then
			' The alarm threshold is the highest y of the alarm series, so a sloped alarm line
			' is judged by its top value.
			If y1 > cLineChart_Alarm.MaxY Then
				s.X.Add(x1)
				s.Y.Add(y1)
				Dim xBefore As Double = CDbl(cLineChart_I1.X(currentIndex - 1))
				Dim yBefore As Double = CDbl(cLineChart_I1.Y(currentIndex - 1))
				Dim xAfter As Double = CDbl(cLineChart_I1.X(currentIndex + 1))
				Dim yAfter As Double = CDbl(cLineChart_I1.Y(currentIndex + 1))
				' x0 is the last point before this one that is below the alarm, or the first
				' point of the series when there is none.
				If yBefore < cLineChart_Alarm.MaxY Then
					x0 = xBefore
				Else
					Dim before As Integer = Math.Max(currentIndex - 2, 0)
					Do While before > 0 AndAlso CDbl(cLineChart_I1.Y(before)) >= cLineChart_Alarm.MaxY
						before -= 1
					Loop
					x0 = CDbl(cLineChart_I1.X(before))
				End If
				If y1 > max1 Then
					i1 = x1
					max1 = y1
				End If
				If yAfter < cLineChart_Alarm.MaxY Then
					x2 = xAfter

					For index As Integer = 1 To 3
						Dim harmonicX As Double = i1 + index * (2 * atd.eccen.CarrierFreq)
						Dim series As C1.Win.C1Chart.ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList(0)
						Dim newY As Double = _chartingRef.GetPeakAtX(series, harmonicX, 1)
					Next
					Dim seriesList As C1.Win.C1Chart.ChartDataSeriesCollection
					Dim halfWidth As Double

					seriesList = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
					' Half the span between the last sub-alarm points on either side, e.g. x0
					' = 118 and x2 = 122 give a half-width of 2.
					halfWidth = (x2 - x0) / 2
					Dim peakY As Double = _chartingRef.GetPeakAtX(seriesList(0), i1, halfWidth)

					_chartingRef.MoveVerticle(cLineChart_VLine, peakY)

					max1 = cLineChart_I1.MinY
				End If
			End If
		End If
		Return False
	End Function


	Private Sub EccenManualMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
		CalcEccentricity(True)
	End Sub

	'Fills the test data grid with the RMS currents and percentages of full load
	Private Sub DisplayGridTestData(ByVal initialize As Boolean)
		Try
			Dim sheet As FarPoint.Win.Spread.SheetView = gridTestData.ActiveSheet
			If initialize Then
				_gridRMSI1 = 2
				_gridRMSI2 = 3
				_gridRMSI3 = 4
				_gridFLAI1 = 6
				_gridFLAI2 = 7
				_gridFLAI3 = 8
				_gridSpeed = 10
				_gridEccFreq = 11
			End If
			' The "#.00" format drops the leading zero, so 0.5 shows as ".50".
			sheet.Cells(_gridRMSI1, 1).Text = Format(atd.eccen.CurrentTotRMS1, "#.00")
			sheet.Cells(_gridRMSI2, 1).Text = Format(atd.eccen.CurrentTotRMS2, "#.00")
			sheet.Cells(_gridRMSI3, 1).Text = Format(atd.eccen.CurrentTotRMS3, "#.00")
			' Percent of full load is RMS / FLA * 100, e.g. 12.5 A on a 50 A nameplate gives
			' 25.00. With a zero FLA the cells keep their previous text.
			If atd.com.m_NPFLA <> 0 Then
				sheet.Cells(_gridFLAI1, 1).Text = Format(atd.eccen.CurrentTotRMS1 / atd.com.m_NPFLA * 100, "#.00")
				sheet.Cells(_gridFLAI2, 1).Text = Format(atd.eccen.CurrentTotRMS2 / atd.com.m_NPFLA * 100, "#.00")
				sheet.Cells(_gridFLAI3, 1).Text = Format(atd.eccen.CurrentTotRMS3 / atd.com.m_NPFLA * 100, "#.00")
			End If
			DisplayGridTestDataSpeedAndEccenFreq()
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	'Fills the speed and eccentricity frequency cells of the test data grid
	Private Sub DisplayGridTestDataSpeedAndEccenFreq()
		Dim sheet As FarPoint.Win.Spread.SheetView = gridTestData.ActiveSheet
		If atd.eccen.Speed_lc_status = ZenroLin.belmemex.emax.LCStatus.OK Then
			' Zero is written as "0" because "#.00" would show it as ".00".
			If atd.eccen.Speed <> 0 Then
				sheet.Cells(_gridSpeed, 1).Text = Format(atd.eccen.Speed, "#.00")
			Else
				sheet.Cells(_gridSpeed, 1).Text = "0"
			End If
			If atd.eccen.EccenFreq <> 0 Then
				sheet.Cells(_gridEccFreq, 1).Text = Format(atd.eccen.EccenFreq, "#.00")
			Else
				sheet.Cells(_gridEccFreq, 1).Text = "0"
			End If
		Else
			' When the speed status is not OK, the Speed value itself is passed as the
			' exception code, and the eccentricity cell uses the fixed code 2.
			Dim alertAlarm As Object = UI.getComponentRef("Alert Alarm")
			Dim exceptionInfo As Object = Nothing
			sheet.Cells(_gridSpeed, 1).Text = Global.belmemex.util.MultiLang.Translate(alertAlarm.lookupException(atd.eccen.Speed, exceptionInfo))
			sheet.Cells(_gridEccFreq, 1).Text = Global.belmemex.util.MultiLang.Translate(alertAlarm.lookupexception(2, exceptionInfo))
		End If
	End Sub

	'Fills the spectrum grid with the maximum amplitudes and the values at the cursor
	Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
		Dim sheet As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet
		If initialize Then
			sheet.Cells(1, 1).Text = Format(atd.eccen.MaxAmpFreq1, "#.000")
			sheet.Cells(2, 1).Text = Format(atd.eccen.MaxAmp1, "#.00")
			sheet.Cells(3, 1).Text = Format(atd.eccen.MaxAmp2, "#.00")
			sheet.Cells(4, 1).Text = Format(atd.eccen.MaxAmp3, "#.00")
		End If
		' The point index found from the cursor is applied to I1, I2 and I3 alike, so all
		' three series must share the same x points.
		atd.eccen.Spec.selectedPoint = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, CDbl(cLineChart_VLine.X(0)), atd.com.m_Mode)
		atd.eccen.Spec.CursorFreq = CDbl(cLineChart_VLine.X(0))
		sheet.Cells(1, 2).Text = Format(atd.eccen.Spec.CursorFreq, "#.000")
		sheet.Cells(2, 2).Text = Format(cLineChart_I1.Y(atd.eccen.Spec.selectedPoint), "#.00")
		sheet.Cells(3, 2).Text = Format(cLineChart_I2.Y(atd.eccen.Spec.selectedPoint), "#.00")
		sheet.Cells(4, 2).Text = Format(cLineChart_I3.Y(atd.eccen.Spec.selectedPoint), "#.00")
	End Sub


	Private Function CalcEccentricity(Optional ByVal Manual As Boolean = False) As Boolean
		Try
			' The result is saved and marked unsaved only when the eccentricity points were
			' calculated; otherwise this returns False.
			If _eccenRef.CalcSpectrumEccenPoints(Manual, False, True) Then
				_eccenGraphs.PlotPoints(atd, chart, CShort(cboScale.SelectedIndex), ScrollHChart)
				DisplayGridTestDataSpeedAndEccenFreq()

				'set the cursor frequency
				With gridSpectrum.ActiveSheet
					.Cells(1, 2).Value = Format(atd.eccen.Spec.CursorFreq, "#.00")
				End With

				'save data
				Dim SpectrumData As SaveEccentricityData = New SaveEccentricityData(atd)
				SpectrumData.Update_Eccen_Eccentricity()
				FormControlSharedMethods.setDataSaved(atd, False)
				Return True
			End If
		Catch ex As Exception
			Debug.DisplayError(ex, "")
			Throw ex
		End Try
	End Function

#End Region
End Class
