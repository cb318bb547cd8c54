' Handles speed and bar-count changes and an automatic eccentricity peak search on the spectrum
' chart of FormEccenSpectrum. A speed or bar change is written into atd.eccen, and the spectrum is
' recomputed by Eccen and replotted by _eccenGraphs. Then the grid is refreshed, the change is
' pushed through SaveEccentricityData and the data is flagged unsaved. The auto search scans
' spectrum points between _lowerBound and _upperBound that lie above the alarm line. It builds
' candidate series of four peaks spaced 2 * CarrierFreq apart, keeps one, and copies its
' frequencies and amplitudes into atd.eccen.
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.calculations
Imports Newtonsoft.Json
Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports belmemex.util.Json


Partial Public Class FormEccenSpectrum
	Inherits ClsFormControlUtil
	Implements ISaveTestData

'   ========CHART ADDS==================

	Public Sub ChangeSpeed(ByVal NewSpeed As Single)
		Try

			' A positive speed is stored with Calculated status; zero or a negative value falls
			' back to 4.0 with Default status and leaves chkVerticle unchecked.
			If (NewSpeed > 0) Then
				atd.eccen.Speed = NewSpeed
				atd.eccen.Speed_lc_status = LCStatus.Calculated

				chkVerticle.Checked = True 'Default for max-gain
			Else
				atd.eccen.Speed = 4.0
				atd.eccen.Speed_lc_status = LCStatus.Default

				chkVerticle.Checked = False
			End If

			atd.eccen.EccenFreq = 0

			' The new speed feeds the recalculation; only a True result resets the scale to index
			' 4 and redraws, otherwise the previous plot stays while grid, save data and unsaved
			' flag are still updated.
			Dim calc As New Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
			If (calc.CalcSpectrumEccenPoints(False, False, True)) Then
				atd.eccen.Spec.ScaleIndex = 4
				_eccenGraphs.PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex, Nothing)
			End If

			DisplayGridTestDataSpeedAndEccenFreq()

			Dim saveRef As New SaveEccentricityData(atd)
			saveRef.Update_Eccen_SpeedChanged()

			FormControlSharedMethods.setDataSaved(atd, False)
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub ChangeBarsMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try

			' Declared as Object, so the dialog members below are bound at run time; ShowDialog is
			' modal, so Dispose runs only after the dialog closes.
			Dim changeBarsDialog As Object = New frmInput
			changeBarsDialog.setParentFormRef = Me
			changeBarsDialog.setDefaultEntry = atd.com.m_NPBars
			changeBarsDialog.FormInitialize("Bars")
			changeBarsDialog.StartPosition = FormStartPosition.CenterParent
			changeBarsDialog.ShowDialog(Me)
			changeBarsDialog.Dispose()

		Catch ex As Exception
			Throw ex
		End Try
	End Sub
	Private Sub EstimateBarsMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		EstimateBars()
	End Sub
	''' <summary>
	''' Same sequence as ChangeSpeed, but the second flag passed to CalcSpectrumEccenPoints is True
	''' here.
	''' </summary>
	Public Sub Changebars(ByVal newBars As Integer)
		Try

			atd.eccen.Spec.NPBars = newBars

			Dim calc As New Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
			If (calc.CalcSpectrumEccenPoints(False, True, True)) Then
				atd.eccen.Spec.ScaleIndex = 4
				_eccenGraphs.PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex, Nothing)
			End If

			updateBarsOnGridData()

			Dim saveRef As New SaveEccentricityData(atd)
			saveRef.Update_Eccen_BarsChanged()

			FormControlSharedMethods.setDataSaved(atd, False)
		Catch ex As Exception
			Throw ex
		End Try
	End Sub
	Private Sub updateBarsOnGridData()

		Dim view As FarPoint.Win.Spread.SheetView = gridNamePlate.ActiveSheet
		Dim row As Integer

		' Row 0 is skipped; only the first row labelled "Bars" is written, and if none exists the
		' grid is left unchanged.
		For row = 1 To (view.Rows.Count - 1)
			If view.Cells(row, 0).Text = "Bars" Then
				view.Cells(row, 1).Text = atd.eccen.spec.nPBars
				Exit For
			End If
		Next

	End Sub
	Private Sub HarmonicsMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		changeMenuButtonCheck(HarmonicsMenu)
		showHarmonics(HarmonicsMenu.Checked)
	End Sub
	''' <summary>
	''' The grid is refreshed whether or not a pattern was found; errors are shown to the user
	''' instead of being rethrown.
	''' </summary>
	Private Sub EccenAuto_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			showHarmonics(True)
			HarmonicsMenu.Checked = True
			CalcEccentricity(False)
			If (CalculateEccentricityAuto()) Then
				Dim saveRef As New SaveEccentricityData(atd)
				saveRef.Update_Eccen_Eccentricity()

				FormControlSharedMethods.setDataSaved(atd, False)

			Else
				Dim message As String = MultiLang.Translate("Eccentricity Auto Search Completed") & Environment.NewLine &
					MultiLang.Translate("Pattern not detected.")
				InformUser.Info(message, MultiLang.Translate("Search Completed"))
			End If
			DisplayGridTestData(False)
		Catch ex As Exception
			Debug.DisplayError(ex, "")
			InformUser.Exception(MultiLang.Translate("An error occurred while searching for Eccentricity peaks pattern"), Nothing, "Error")
		End Try
	End Sub
	''' <summary>
	''' Returns True after writing the four peaks and EccenFreq into atd.eccen, or False when no
	''' candidate series survives, leaving those fields untouched.
	''' </summary>
	Private Function CalculateEccentricityAuto() As Boolean
		chart.ChartLabels.LabelsCollection.Clear()
		RemoveSeriesWithTag(ECCEN_PEAKS_TAG)
		Dim seriesRetriever As New ChartSeriesRetriever
		Dim cdsSpectrum As ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList(0)
		Dim highestPoint1X As New XYPoint(0, cLineChart_I1.MinY)
		Dim peakColor As Color = Color.Salmon
		Dim newseries As ChartDataSeries
		' The loop bound comes from cLineChart_I1 but values are read from cdsSpectrum at the same
		' index, and it exits at the first X above _upperBound, so ascending X is expected.
		For i As Integer = 0 To cLineChart_I1.X.Length - 1
			Dim currentPoint As New XYPoint(cdsSpectrum.X(i), cdsSpectrum.Y(i))
			If (currentPoint.X > _upperBound) Then
				Exit For
			End If

			' Harmonic X values are stored as Single, so the point is narrowed before the lookup.
			Dim addpoint As Boolean = _xListHarmonics.Contains(CSng(currentPoint.X))
			If (Not addpoint) Then
				Dim inBetweenBounds As Boolean = currentPoint.X > _lowerBound And currentPoint.X < _upperBound
				If (inBetweenBounds) Then

					Dim y As Boolean = currentPoint.Y > cLineChart_Alarm.MaxY
					If (y) Then

						Dim beforeY As New XYPoint(cdsSpectrum.X(i - 1), cdsSpectrum.Y(i - 1))
						Dim nextY As New XYPoint(cdsSpectrum.X(i + 1), cdsSpectrum.Y(i + 1))

						If (highestPoint1X.Y < currentPoint.Y) Then
							highestPoint1X = currentPoint
						End If

						' A point above the alarm line whose right neighbour is lower starts a
						' candidate, so a rising run yields only one start at its top.
						If (nextY.Y < currentPoint.Y) Then
							' Candidates are drawn as size 35 vertical markers with no line, and
							' the tag lets RemoveSeriesWithTag clear them on the next search.
							newseries = New ChartDataSeries
							newseries.Display = SeriesDisplayEnum.Show
							newseries.LegendEntry = False
							newseries.SymbolStyle.Color = peakColor
							newseries.SymbolStyle.Size = 35
							newseries.SymbolStyle.Shape = SymbolShapeEnum.VerticalLine
							newseries.Tag = ECCEN_PEAKS_TAG
							newseries.LineStyle.Pattern = LinePatternEnum.None
							newseries.LineStyle.Color = Color.Red
							newseries.LineStyle.Thickness = 0
							chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(newseries)
							FindNextThreePeaks(currentPoint, cdsSpectrum, newseries, _xListHarmonics)
						End If
					End If
				End If
			End If
		Next

		Dim primarySeries As ChartDataSeries = FindSeriesWithHighestPeakAverage()

		If (primarySeries IsNot Nothing) Then
			If (primarySeries.Length = 4) Then

				' The axis centres between the two inner peaks, e.g. peaks at 44, 50, 56 and 62
				' give a centre of 53.
				Dim center As Double = (primarySeries.X(1) + primarySeries.X(2)) / 2
				_chartingRef.CenterAxisOnPoint(chart, center, 0)

				_chartingRef.MoveVerticle(cLineChart_VLine, center)
			Else 'perhaps the series has biffed and only 1 point is detected
				Dim center As Single = CSng(chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Item(0).X(0))
				_chartingRef.CenterAxisOnPoint(chart, center, 0)

				_chartingRef.MoveVerticle(cLineChart_VLine, center)
			End If

			atd.eccen.Peak1_NegThirdFreq = CDbl(primarySeries.X(0))
			' Each peak's frequency is mapped to an index in m_xPointData, and row 1 of that array
			' at the index gives its amplitude.
			atd.eccen.Spec.NegThirdAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak1_NegThirdFreq, atd.com.m_Mode)
			atd.eccen.Peak1_NegThirdAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.NegThirdAmp_Point)

			atd.eccen.Peak2_NegFirstFreq = CDbl(primarySeries.X(1))
			atd.eccen.Spec.negFirstAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak2_NegFirstFreq, atd.com.m_Mode)
			atd.eccen.Peak2_NegFirstAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.negFirstAmp_Point)

			atd.eccen.Peak3_PosFirstFreq = CDbl(primarySeries.X(2))
			atd.eccen.Spec.PosFirstAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak3_PosFirstFreq, atd.com.m_Mode)
			atd.eccen.Peak3_PosFirstAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.PosFirstAmp_Point)

			atd.eccen.Peak4_PosThirdFreq = CDbl(primarySeries.X(3))
			atd.eccen.Spec.posThirdAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak4_PosThirdFreq, atd.com.m_Mode)
			atd.eccen.Peak4_PosThirdAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.posThirdAmp_Point)

			' EccenFreq is the midpoint of the two inner peaks, matching the chart centre above,
			' e.g. (56 + 50) / 2 = 53.
			atd.eccen.EccenFreq = (atd.eccen.Peak3_PosFirstFreq + atd.eccen.Peak2_NegFirstFreq) / 2
			atd.eccen.Spec.EccenFreq_point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.EccenFreq, atd.com.m_Mode)

			_eccenGraphs.AddLabelsToPeakPoints(atd, chart)

			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Despite the name, it keeps the tagged series with the smallest absolute mean Y; a mean of
	''' 9999 or more is never chosen. It does nothing and returns Nothing unless the secondary group
	''' holds more than one series.
	''' </summary>
	Private Function FindSeriesWithHighestPeakAverage() As ChartDataSeries
		Dim lowestTotalAverage As Single = 9999
		Dim primarySeries As ChartDataSeries = Nothing

		If (chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count > 1) Then
			For i As Integer = 0 To chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count - 1
				Dim currentSeries As ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList(i)
				If (currentSeries.Tag = ECCEN_PEAKS_TAG) Then

					Dim currentTotalSum As Single = 0
					Dim pointString As String = ""
					For Each p As PointF In currentSeries.PointData
						currentTotalSum += p.Y
						pointString += String.Format("({0},{1}) ", p.X, p.Y)
					Next
					Dim currentAverage As Single = Math.Abs(currentTotalSum / currentSeries.PointData.Length)
					Debug.WriteLine(String.Format("{0}   SUM: {1}   AVERAGE: {2}", pointString, currentTotalSum, currentAverage))
					If (currentAverage < lowestTotalAverage) Then
						lowestTotalAverage = currentAverage
						primarySeries = currentSeries
					End If
				End If
			Next
			' Every candidate is removed and only the chosen series is added back, so one peak
			' series remains on the chart.
			RemoveSeriesWithTag(ECCEN_PEAKS_TAG)
			If (primarySeries IsNot Nothing) Then
				chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(primarySeries)
			End If
		End If

		Return primarySeries
	End Function

	''' <summary>
	''' Targets lie at the start X plus i * 2 * CarrierFreq for i = 0 to 3, e.g. start 44 with
	''' CarrierFreq 3 gives 44, 50, 56 and 62. Any target that fails removes the whole candidate
	''' from the chart, so a series that stays holds exactly four points. Here primarySeries is the
	''' spectrum being searched, not a peak series.
	''' </summary>
	Private Sub FindNextThreePeaks(ByVal highestPointForPeak As XYPoint, ByRef primarySeries As ChartDataSeries, ByRef currentSeries As ChartDataSeries, ByRef harmonicsSeries As List(Of Single))

		For i As Integer = 0 To 3
			Dim nextPeak As Double = highestPointForPeak.X + ((i) * (2 * atd.eccen.CarrierFreq))
			If (MeetsConditions(nextPeak, harmonicsSeries)) Then

				Dim LowerIndex As Integer = 0
				Dim postValueForPoint As Double = 0.0
				' GetPeakAtX fills postValueForPoint and LowerIndex by reference; the stored point
				' is the spectrum point at LowerIndex, which is checked against the bounds and
				' harmonics again.
				_chartingRef.GetPeakAtX(primarySeries, nextPeak, 2, postValueForPoint, LowerIndex)
				Dim newPoint As New XYPoint(primarySeries.X(LowerIndex), primarySeries.Y(LowerIndex))

				If (postValueForPoint > cLineChart_Alarm.MaxY) And (MeetsConditions(newPoint.X, harmonicsSeries)) Then
					currentSeries.X.Add(newPoint.X)
					currentSeries.Y.Add(newPoint.Y)
					' The candidate was the last series added to the group, so its markers shrink
					' from 35 to 20 once the fourth peak is accepted.
					If (i = 3) Then
						Dim secondLastIndex As Integer = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count
						chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList(secondLastIndex - 1).SymbolStyle.Size = 20
					End If
				Else
					chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Remove(currentSeries)
					Exit For
				End If
			Else
				chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Remove(currentSeries)
				Exit For
			End If
		Next

	End Sub

	''' <summary>
	''' The bounds are exclusive: a value equal to _lowerBound or _upperBound is rejected.
	''' </summary>
	Private Function MeetsConditions(ByVal nextPeak As Double, ByVal harmonicsSeries As List(Of Single)) As Boolean
		If (nextPeak <= _lowerBound) Then
			Return False
		ElseIf (nextPeak >= _upperBound) Then
			Return False
		ElseIf (IsHarmonicPoint(nextPeak)) Then
			Return False
		Else
			Return True
		End If
	End Function

	Private Function IsHarmonicPoint(ByVal nextPeak As Double) As Boolean
		If (_xListHarmonics.Contains(nextPeak)) Then
			Return True
		End If

		' Rounded neighbours are also tested, so 59.4 counts as harmonic when 59.4, 60 or 59 is in
		' _xListHarmonics.
		Dim cNextPeak As Integer = Math.Ceiling(nextPeak)
		If (_xListHarmonics.Contains(cNextPeak)) Then
			Return True
		End If

		Dim fNextPeak As Integer = Math.Floor(nextPeak)
		If (_xListHarmonics.Contains(fNextPeak)) Then
			Return True
		End If
		Return False
	End Function

	Private Sub CenterOnPoint(ByRef chart As C1Chart, ByVal point As Integer)
		Try
			Dim pointsOfDiff As Integer

			' Half the visible X span is kept around the point, e.g. axis 100 to 300 with point
			' 250 gives 150 to 350 before clamping.
			pointsOfDiff = (chart.ChartArea.AxisX.Max - chart.ChartArea.AxisX.Min) / 2
			Dim zoomMin As Integer = point - pointsOfDiff
			Dim zoomMax As Integer = point + pointsOfDiff

			If (zoomMin < 0) Then
				zoomMin = 0
			End If

			Dim maxIndex As Object = chart.ChartGroups(0).ChartData(0).Length
			Dim lastPoint As Object = chart.ChartGroups(0).ChartData(0).X(maxIndex - 1)

			' A maximum past the last data X is replaced by the series MaxX and then capped at the
			' current axis maximum, e.g. last X 320 with axis maximum 300 gives 150 to 300.
			If (zoomMax > lastPoint) Then
				zoomMax = chart.ChartGroups(0).ChartData(0).MaxX
				If (zoomMax > chart.ChartArea.AxisX.Max) Then
					zoomMax = chart.ChartArea.AxisX.Max
				End If
			End If

			chart.ChartArea.AxisX.Min = zoomMin
			chart.ChartArea.AxisX.Max = zoomMax

		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try
	End Sub
End Class
