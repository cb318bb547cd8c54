' Handles the menu commands of the eccentricity spectrum view: diagnostic notes, data corrections,
' window function choice, speed and bar count entry, harmonics display and an automatic search for
' the eccentricity peak pattern. Speed and bar changes follow the same path: write the value into
' atd.eccen, recompute through the Eccen calculation, replot only if that succeeds, refresh the
' name plate grid, persist through SaveEccentricityData and mark the test unsaved. The auto search
' reads the fields _lowerBound, _upperBound and _xListHarmonics and the alarm line's MaxY, which
' EccenAuto_click prepares by calling CalcEccentricity first. It builds candidate series in the
' secondary chart group tagged ECCEN_PEAKS_TAG, prunes them in FindNextThreePeaks, keeps one in
' FindSeriesWithHighestPeakAverage and centers the chart on it.
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Chart
Imports belmemex.util
Imports Emax.belmemex.emax.ReportGeneration
Imports Emax.belmemex.emax.calculations
Imports ZenroLin.belmemex.emax
Imports FarPoint.Win.Spread
Imports belmemex.atd
Imports ZenroLin.Simplified
Imports belmemex.emax.DbMethods
Imports System.Drawing

Partial Public Class EccentricitySpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, IFormStackable

    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)
        ' Fills a diagnostic message with the active asset's identifiers and hands it to the UI's
        ' "Messaging" component; any failure is reported through Debug.DisplayError and goes no
        ' further.
        Dim msgItem As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            Dim gui = Me.UI.getComponentRef("Messaging")
            msgItem.AssetOrgSite = atd.com.m_AssetOrgSite
            msgItem.MsgTypeId = 1
            msgItem.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msgItem.TestTypeID = atd.com.m_TestTypeId
            msgItem.AssetName = atd.com.m_AssetName
            msgItem.AssetUUID = atd.com.m_AssetUUID
            gui.methodInterface("composeDiagnosticMsg", msgItem)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)

        ' Tests whose tech type id is 9 get a notice instead of the corrections dialog.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The dialog gets this form as its ISaveTestData, and every setter runs before
        ' FormInitialize so the dialog starts with the active test data, parent, UI and assembly
        ' location.
        Dim dlg As New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
        dlg.SetActiveTestData = atd
        dlg.SetParentForm = Me
        dlg.setUiRef(Me.UI)
        dlg.SetAssemblyLocation = assemblyLocation
        dlg.FormInitialize()
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ShowDialog(Me)

    End Sub
    ''' <summary>
    ''' Public entry that redraws the eccentricity display and then flags the test data as unsaved,
    ''' so the change must be saved later.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateEccen(atd, isFormInitialize)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub
    ''' <summary>
    ''' Each window function item passes its own menu item and the matching WindowFunction value to
    ''' windowFunctionChange.
    ''' </summary>
    Private Sub funcRectangleMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcRectangleMenu, WindowFunction.RECTANGLE)
    End Sub

    Private Sub funcTriangularMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcTriangularMenu, WindowFunction.Triangular)
    End Sub
    Private Sub funcSineMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineMenu, WindowFunction.SINE)
    End Sub
    Private Sub funcSineCubedMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineCubedMenu, WindowFunction.SINE_CUBED)
    End Sub
    Private Sub funcSineFourthMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineFourthMenu, WindowFunction.SINE_FOURTH)
    End Sub
    Private Sub funcHammingMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcHammingMenu, WindowFunction.Hamming)
    End Sub
    Private Sub funcHanningMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcHanningMenu, WindowFunction.Hanning)
    End Sub
    Private Sub funcBlackmanMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanMenu, WindowFunction.Blackman)
    End Sub
    Private Sub funcBlackmanHarris3aMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris3aMenu, WindowFunction.Blackman_Harris_3a)
    End Sub
    Private Sub funcBlackmanHarris3bMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris3bMenu, WindowFunction.Blackman_Harris_3b)
    End Sub
    Private Sub funcBlackmanHarris4aMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris4aMenu, WindowFunction.Blackman_Harris_4a)
    End Sub
    Private Sub funcBlackmanHarris4bMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris4bMenu, WindowFunction.Blackman_Harris_4b)
    End Sub
    Private Sub funcGuassianMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcGuassianMenu, WindowFunction.Gaussian)
    End Sub
    Private Sub ChangeSpeedMenu_click(sender As Object, e As EventArgs)
        Try
            ' The input form is held as Object, so its setters and FormInitialize are late bound;
            ' the "Speed" argument selects what the dialog asks for.
            Dim c As Object = New frmInput
            c.setParentFormRef = Me
            ' The "#.00" format shows two decimals, so 29.5 appears as "29.50" and 0.5 as ".50".
            c.setDefaultEntry = atd.eccen.Speed.ToString("#.00")
            c.FormInitialize("Speed")
            c.StartPosition = FormStartPosition.CenterParent
            c.ShowDialog(Me)
            c = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' A positive speed is stored as entered and ticks chkVerticle; zero or a negative value resets
    ''' the speed to 4, marks it Calculated and unticks chkVerticle.
    ''' </summary>
    Public Sub ChangeSpeed(NewSpeed As Single)
        Try

            If NewSpeed > 0 Then
                atd.eccen.Speed = NewSpeed
                atd.eccen.Speed_lc_status = LCStatus.Entered
                chkVerticle.Checked = True
            Else
                atd.eccen.Speed = 4
                atd.eccen.Speed_lc_status = LCStatus.Calculated
                chkVerticle.Checked = False
            End If
            ' EccenFreq is cleared before recalculation, so no frequency from the old speed
            ' survives.
            atd.eccen.EccenFreq = 0
            Dim eccenCalc As New Global.Emax.belmemex.emax.calculations.Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
            ' The chart is replotted at scale index 4 only when the calculation reports success,
            ' while the grid update, save and unsaved flag run in either case.
            If (eccenCalc.CalcSpectrumEccenPoints(False, False, True)) Then
                atd.eccen.Spec.ScaleIndex = 4
                _eccenGraphs.PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex, Nothing)
            End If
            DisplayGridTestDataSpeedAndEccenFreq()
            Dim eccencls As New SaveEccentricityData(atd)
            eccencls.Update_Eccen_SpeedChanged()
            FormControlSharedMethods.setDataSaved(atd, False)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub ChangeBarsMenu_click(sender As Object, e As EventArgs)
        Try
            ' The default shown comes from atd.com.m_NPBars, while Changebars writes
            ' atd.eccen.Spec.NPBars.
            Dim c As Object = New frmInput
            c.setParentFormRef = Me
            c.setDefaultEntry = atd.com.m_NPBars
            c.FormInitialize("Bars")
            c.StartPosition = FormStartPosition.CenterParent
            c.ShowDialog(Me)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub EstimateBarsMenu_click(sender As Object, e As EventArgs)
        EstimateBars()
    End Sub
    ''' <summary>
    ''' Stores the bar count without range checks and recomputes with the second calculation flag
    ''' set to True, where ChangeSpeed passes False; plotting again depends on the calculation
    ''' succeeding.
    ''' </summary>
    Public Sub Changebars(newBars As Integer)
        Try
            atd.eccen.Spec.NPBars = newBars
            Dim eccenCalc As New Global.Emax.belmemex.emax.calculations.Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
            If (eccenCalc.CalcSpectrumEccenPoints(False, True, True)) Then
                atd.eccen.Spec.ScaleIndex = 4
                _eccenGraphs.PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex, Nothing)
            End If
            updateBarsOnGridData()
            Dim eccencls As New SaveEccentricityData(atd)
            eccencls.Update_Eccen_BarsChanged()
            FormControlSharedMethods.setDataSaved(atd, False)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Scans the grid from row 1 for the first row whose first column reads "Bars" and writes the
    ''' new count into its second column; if no row matches, the grid is left unchanged.
    ''' </summary>
    Private Sub updateBarsOnGridData()

        Dim s As SheetView = gridNamePlate.ActiveSheet
        Dim i As Integer
        For i = 1 To (s.Rows.Count - 1)
            If (s.Cells(i, 0).Text = "Bars") Then


                s.Cells(i, 1).Text = atd.eccen.Spec.NPBars

                Exit For
            End If
        Next i

    End Sub
    Private Sub HarmonicsMenu_click(sender As Object, e As EventArgs)
        ' The check state is toggled first, so showHarmonics gets the new state.
        changeMenuButtonCheck(HarmonicsMenu)
        showHarmonics(HarmonicsMenu.Checked)
    End Sub
    Private Sub EccenAuto_click(sender As Object, e As EventArgs)
        Try
            ' Harmonics are forced visible and CalcEccentricity(False) runs before the search,
            ' which reads the harmonic list and search bounds.
            showHarmonics(True)
            HarmonicsMenu.Checked = True
            CalcEccentricity(False)
            CalculateEccentricityAuto()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while searching for Eccentricity peaks pattern"), Nothing, "Error")

        End Try
    End Sub

    Private Sub CalculateEccentricityAuto()
        ' Peak series from an earlier search are removed first, so only this run's candidates
        ' compete.
        RemoveSeriesWithTag(ECCEN_PEAKS_TAG)

        Dim chartSeriesRetriever As New ChartSeriesRetriever()
        Dim currentSeries As ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList(0)
        Dim harmonicIgnorePoint As New XYPoint(0, cLineChart_I1.MinY)
        Dim peakColor As Color = Color.Salmon

        ' Walks the primary spectrum in X order for as many points as cLineChart_I1 holds and
        ' stops at the first point beyond _upperBound.
        For i = 0 To cLineChart_I1.X.Length - 1
            Dim spectralLinePoint As New XYPoint(currentSeries.X(i), currentSeries.Y(i))
            ' Here a point is skipped only if its X is exactly in the harmonic list; the later
            ' checks in IsHarmonicPoint also accept a ceiling or floor match.
            Dim isHarmonicPeak = _xListHarmonics.Contains(spectralLinePoint.X)

            Dim outsideRange = spectralLinePoint.X > _upperBound
            If outsideRange Then
                Exit For
            End If

            Dim isOutsideHarmonicBounds = Not isHarmonicPeak
            If (isOutsideHarmonicBounds) Then
                Dim insideRange = spectralLinePoint.X > _lowerBound And spectralLinePoint.X < _upperBound
                If (insideRange) Then
                    ' A candidate start must lie strictly between the bounds and rise above the
                    ' alarm line's MaxY.
                    Dim isOverAlarm = spectralLinePoint.Y > cLineChart_Alarm.MaxY
                    If (isOverAlarm) Then
                        Dim pointBeforeSpectralPoint As New XYPoint(currentSeries.X(Math.Max(i - 1, 0)), currentSeries.Y(Math.Max(i - 1, 0)))
                        Dim pointAfterSpectralPoint As New XYPoint(currentSeries.X(Math.Min(i + 1, currentSeries.Length - 1)), currentSeries.Y(Math.Min(i + 1, currentSeries.Length - 1)))

                        Dim pointBeforeIsLessThanCurr = harmonicIgnorePoint.Y < spectralLinePoint.Y

                        If (pointBeforeIsLessThanCurr) Then
                            harmonicIgnorePoint = spectralLinePoint
                        End If

                        ' Only the following point is compared, so a point above the alarm whose
                        ' next point is lower starts a candidate series; a point at the last index
                        ' compares with itself and never qualifies.
                        Dim pointAfterIsLessThanCurr = pointAfterSpectralPoint.Y < spectralLinePoint.Y
                        If (pointAfterIsLessThanCurr) Then
                            ' Each candidate is a line-less series of large salmon crosses in the
                            ' secondary group, tagged so it can be found and removed later.
                            Dim newPeakSeries = New ChartDataSeries
                            newPeakSeries.Display = SeriesDisplayEnum.Show
                            newPeakSeries.LegendEntry = False
                            newPeakSeries.SymbolStyle.Color = peakColor
                            newPeakSeries.SymbolStyle.Size = 35
                            newPeakSeries.SymbolStyle.Shape = SymbolShapeEnum.Cross
                            newPeakSeries.Tag = ECCEN_PEAKS_TAG
                            newPeakSeries.LineStyle.Pattern = LinePatternEnum.None
                            newPeakSeries.LineStyle.Color = Color.Red
                            newPeakSeries.LineStyle.Thickness = 0
                            chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(newPeakSeries)

                            ' The candidate is appended before the call, so FindNextThreePeaks can
                            ' drop it or enlarge it as the last series of the group.
                            FindNextThreePeaks(spectralLinePoint, currentSeries, newPeakSeries, _xListHarmonics)
                        End If
                    End If

                End If
            End If
        Next
        Dim eccenPeakSeries As ChartDataSeries = FindSeriesWithHighestPeakAverage()


        If (eccenPeakSeries Is Nothing) Then
            Dim message = MultiLang.Translate("Eccentricity Auto Search Completed") & Environment.NewLine & MultiLang.Translate("Pattern not detected.")
            MessageBox.Show(message, MultiLang.Translate("Search Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' A four-point series is centered between its second and third points, e.g. X values
            ' 100, 120, 140, 160 center on 130; otherwise the first series in the secondary group
            ' supplies the center.
            If (eccenPeakSeries.Length = 4) Then
                Dim centerAxisOnPoint As Double = (eccenPeakSeries.X(1) + eccenPeakSeries.X(2)) / 2
                _chartingRef.CenterAxisOnPoint(chart, centerAxisOnPoint, 0)
                _chartingRef.MoveVerticle(cLineChart_VLine, centerAxisOnPoint)
            Else
                Dim centerAxisOnPoint As Single = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList(0).X(0)
                _chartingRef.CenterAxisOnPoint(chart, centerAxisOnPoint, 0)
                _chartingRef.MoveVerticle(cLineChart_VLine, centerAxisOnPoint)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Despite its name, this keeps the tagged series with the lowest absolute average Y, e.g. Y
    ''' values 3, 5, 4, 4 give an average of 4; averages of 9999 or more are never picked.
    ''' </summary>
    Private Function FindSeriesWithHighestPeakAverage() As ChartDataSeries
        Dim lowestPeakAverage As Single = 9999
        Dim peakSeriesWithLowestPlace As ChartDataSeries = Nothing
        ' With one series or fewer in the secondary group, nothing is compared and Nothing is
        ' returned.
        If (chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count > 1) Then

            For i = 0 To chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count - 1
                Dim ChartDataSeries = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList(i)

                If (ChartDataSeries.Tag = ECCEN_PEAKS_TAG) Then

                    Dim Sum As Single = 0
                    Dim line As String = ""
                    For Each point As Drawing.PointF In ChartDataSeries.PointData
                        Sum += point.Y
                        line &= $"({point.X},{point.Y}) "
                    Next
                    Dim Average As Single = Math.Abs(Sum / ChartDataSeries.PointData.Length)
                    Debug.WriteLine($"{line}   SUM: {Sum}   AVERAGE: {Average}")
                    If (Average < lowestPeakAverage) Then
                        lowestPeakAverage = Average
                        peakSeriesWithLowestPlace = ChartDataSeries
                    End If
                End If
            Next
            ' All tagged series are removed and only the winner is added back, so at most one peak
            ' series stays on the chart.
            RemoveSeriesWithTag(ECCEN_PEAKS_TAG)
            If (peakSeriesWithLowestPlace IsNot Nothing) Then
                chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(peakSeriesWithLowestPlace)
            End If
        End If
        Return peakSeriesWithLowestPlace
    End Function


    ''' <summary>
    ''' primarySeries is the spectrum and currentSeries is the candidate being built; steps 0 to 3
    ''' target the start X plus multiples of twice the carrier frequency, e.g. with a carrier of 10
    ''' and a start of 100 the targets are 100, 120, 140 and 160.
    ''' </summary>
    Private Sub FindNextThreePeaks(highestPointForPeak As XYPoint, ByRef primarySeries As ChartDataSeries, ByRef currentSeries As ChartDataSeries, ByRef harmonicsSeries As List(Of Single))
        For i = 0 To 3
            Dim nextPeak As Double = highestPointForPeak.X + (i * (2 * atd.eccen.CarrierFreq))

            If (MeetsConditions(nextPeak, harmonicsSeries)) Then
                Dim peakIndex As Integer = 0
                Dim yValue As Double = Nothing
                ' The value 2 goes to GetPeakAtX, and the method then reads back the peak index
                ' and Y it supplies.
                _chartingRef.GetPeakAtX(primarySeries, nextPeak, 2, yValue, peakIndex)


                Dim nextPeakPoint As New XYPoint(primarySeries.X(peakIndex), primarySeries.Y(peakIndex))

                ' The peak found must also clear the alarm line and pass the bound and harmonic
                ' checks again, because it can sit away from the target.
                If (yValue > cLineChart_Alarm.MaxY And MeetsConditions(nextPeakPoint.X, harmonicsSeries)) Then
                    currentSeries.X.Add(nextPeakPoint.X)
                    currentSeries.Y.Add(nextPeakPoint.Y)

                    ' After the fourth point is added, the candidate's symbol shrinks from 35 to
                    ' 20 to mark a complete pattern.
                    If (i = 3) Then
                        Dim maxVal = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Count
                        chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList(maxVal - 1).SymbolStyle.Size = 20
                    End If
                Else
                    ' Any failed step removes the whole candidate, so a series stays only when all
                    ' four steps pass.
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
    ''' The target must lie strictly inside the search bounds and not match a harmonic.
    ''' </summary>
    Private Function MeetsConditions(nextPeak As Double, harmonicsSeries As List(Of Single)) As Boolean
        If (nextPeak <= _lowerBound) Then Return False
        If (nextPeak >= _upperBound) Then Return False
        If (IsHarmonicPoint(nextPeak)) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Matches the exact value, its ceiling or its floor against the harmonic list, e.g. 59.4
    ''' checks 59.4, 60 and 59.
    ''' </summary>
    Private Function IsHarmonicPoint(nextPeak As Double) As Boolean

        If (_xListHarmonics.Contains(nextPeak)) Then
            Return True
        Else
            Dim ceilingValue As Integer = Math.Ceiling(nextPeak)
            If (_xListHarmonics.Contains(ceilingValue)) Then Return True

            Dim floorValue As Integer = Math.Floor(nextPeak)
            If (_xListHarmonics.Contains(floorValue)) Then Return True
        End If

        Return False
    End Function

    Private Sub CenterOnPoint(ByRef chart As C1Chart, point As Integer)

        Try
            ' Half the current X span, rounded to an Integer, is kept on each side of the point,
            ' e.g. an axis of 0 to 200 gives 100.
            Dim width As Integer = (chart.ChartArea.AxisX.Max - chart.ChartArea.AxisX.Min) / 2
            Dim newXMin As Integer = point - width
            Dim newXMax As Integer = point + width

            ' A negative minimum is clamped to 0, so a point of 50 on that axis yields 0 to 150
            ' and the view narrows.
            If (newXMin < 0) Then
                newXMin = 0
            End If

            ' The limit is the last X of the first series in group 0; past it, the maximum becomes
            ' that series' MaxX, capped at the current axis maximum.
            Dim logLimit As Object = chart.ChartGroups(0).ChartData(0).Length
            Dim currLimit = chart.ChartGroups(0).ChartData(0).X(logLimit - 1)
            If (newXMax > currLimit) Then
                newXMax = chart.ChartGroups(0).ChartData(0).MaxX
                If (newXMax > chart.ChartArea.AxisX.Max) Then
                    newXMax = chart.ChartArea.AxisX.Max
                End If
            End If
            chart.ChartArea.AxisX.Min = newXMin
            chart.ChartArea.AxisX.Max = newXMax
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
