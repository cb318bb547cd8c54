' Handles the band alarm grid, the horizontal and vertical chart cursors, and the report and graph
' rows of the demod spectrum form. The vertical cursor's X position is shared state:
' UpdateCursorGrid turns it into frequency, amplitude and speed readouts, and UpdateGridAlarms
' bolds the alarm bands that contain it. MoveCursor moves a cursor and then refreshes both grids,
' and the snap button reuses it only for that refresh. changeBandAlarmBGColor rebuilds the
' BandAlarms table in LCOrderSeq order before shading grid columns, because it assumes grid column
' i matches table row i-1. AddGraphInfo must add the GraphInfo row before UpdateGraphInfo can
' overwrite row 0.
Option Strict Off
Option Explicit On

Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports C1.Win.C1Report

Imports com.belmemex
Imports belmemex.util
Imports Emax.belmemex.emax.calculations
Imports ZenroLin
Imports ZenroLin.belmemex.emax

Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable

#Region "Band Alarms Deal with Grid and Chart Mark"

    Private Sub SetAlarmGrid()
        Try
            ' Band alarms are loaded before peaks, so the peak marks are placed on a grid and
            ' chart that already hold the alarm bands.
            _demodCalculations.LoadBandAlarms(chart, GridAlarms) 'Set Grid Alarm

            _demodCharts.LoadPeaks(atd, chart, GridAlarms)

            ' Column 0 is not a band, and columns 1 to defaultBandAlarmCount hold the default
            ' bands. Delete is disabled when no band columns exist beyond those.
            If GridAlarms.ActiveSheet.ColumnCount <= atd.demod.defaultBandAlarmCount + 1 Then
                cmdDeleteBand.Enabled = False
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            ' The error is shown and then rethrown, so the caller also sees the failure.
            Throw ex
        End Try
    End Sub

    Private Sub SetVerticalCursor()

        Dim b As Boolean
        b = True
        ' The step buttons and their step boxes are enabled only while the cursor line is shown,
        ' so a hidden cursor can't be moved.
        If chkVertical.Checked Then
            _chartLineChart_VLine.Display = SeriesDisplayEnum.Show
        Else
            _chartLineChart_VLine.Display = SeriesDisplayEnum.Hide
            b = False

        End If

        cmdRight.Enabled = b
        cmdLeft.Enabled = b
        cmdSnaper.Enabled = b
        cboTol.Enabled = b

    End Sub

    Private Sub SetHorizontalCursor()
        Dim b As Boolean

        b = True
        ' Same as the vertical cursor: Up, Down and the Y step box follow the visibility of the
        ' horizontal line.
        If chkHorizontal.Checked Then
            _chartLineChart_HLine.Display = SeriesDisplayEnum.Show
        Else
            _chartLineChart_HLine.Display = SeriesDisplayEnum.Hide
            b = False

        End If

        cmdUp.Enabled = b
        cmdDown.Enabled = b
        cboYmove.Enabled = b
    End Sub


    ''' <summary>
    ''' "up" and "down" move the horizontal line by the amount in cboYmove, and "left" and "right"
    ''' move the vertical line by one unit of X. Any other string moves nothing, but both grids are
    ''' still refreshed.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)
        Dim MaxThld As Double

        Try
            Select Case Direction
                Case "up"
                    MaxThld = CDbl(MultiLang.ParseNumberToInvariantCulture(cboYmove.Text))


                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_HLine, atd.demod.Spec.chGroup_Prm, "Y", MaxThld)


                Case "down"
                    ' The parsed step is negated, so a step of 0.5 moves the line by -0.5.
                    MaxThld = CDbl(-MultiLang.ParseNumberToInvariantCulture(cboYmove.Text))
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_HLine, atd.demod.Spec.chGroup_Prm, "Y", MaxThld)

                Case "left"
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_VLine, atd.demod.Spec.chGroup_Prm, "X", -1)

                Case "right"

                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_VLine, atd.demod.Spec.chGroup_Prm, "X", 1)

            End Select

            ' The cursor grid is refreshed before the alarm grid, and both read the marker
            ' positions just set above.
            UpdateCursorGrid()
            UpdateGridAlarms()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub UpdatePercentFLA()
        Try
            Dim sheetView As FarPoint.Win.Spread.SheetView = Me.GridCursor.ActiveSheet
            ' The "#.00" format drops the leading zero, so 0.5 is shown as ".50".
            sheetView.Cells(CInt(_grFLA), 1).Text = Format(atd.demod.PctFLA, "#.00")
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the cursor grid from the marker series. Each readout is blanked while its cursor is
    ''' hidden.
    ''' </summary>
    Private Sub UpdateCursorGrid()
        Dim interv As Single
        Dim ix As Long

        Dim sheetView As FarPoint.Win.Spread.SheetView = Me.GridCursor.ActiveSheet

        'Update amplitude cursor from HLine.Position

        If _chartLineChart_HLine.Display = SeriesDisplayEnum.Show Then
            sheetView.Cells(CInt(_grHCursorAmp), 1).Text = Format(_chartLineChart_HLine.Y.Item(0), "0.####")
        Else
            sheetView.Cells(CInt(_grHCursorAmp), 1).Text = ""
        End If

        'Update freq cursors
        If _chartLineChart_VLine.Display = SeriesDisplayEnum.Show Then
            interv = CSng(_chartLineChart_VLine.X.Item(0))

            'Update Hz and VPM cursor and amp at cursor


            If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                sheetView.Cells(CInt(_grVCursorHZ), 1).Text = Format(interv, "0.####")
                sheetView.Cells(CInt(_grVCursorRPM), 1).Text = Format(interv * 60, "0.####")

            Else
                sheetView.Cells(CInt(_grVCursorHZ), 1).Text = Format(interv / 60, "0.####")
                sheetView.Cells(CInt(_grVCursorRPM), 1).Text = Format(interv, "0.####")
            End If

            'Amplitude at cursor
            For ix = 0 To _chartLineChart_Spectrum.Length - 1


                If _chartLineChart_VLine.X.Item(0) < _chartLineChart_Spectrum.X.Item(ix) Then
                    ix = ix - 1
                    Exit For

                End If

            Next

            ' If no point lies past the cursor, the For loop leaves ix at Length, which is clamped
            ' to the last point. If the first point is already past the cursor, ix becomes -1 and
            ' is clamped to 0.
            If ix > _chartLineChart_Spectrum.Length - 1 Then ix = _chartLineChart_Spectrum.Length - 1
            If ix < 0 Then ix = 0

            sheetView.Cells(CInt(_grAmpAtVCursor), 1).Text = Format(_chartLineChart_Spectrum.Y.Item(ix), "0.####")

            ' The speed cells are recalculated only for a positive cursor position. At zero or
            ' below they keep their earlier text.
            If interv > 0 Then

                interv = _chartLineChart_VLine.X.Item(0)
                ' CalcSpeed always receives Hz, so an RPM-mode position is divided by 60 first.
                ' The three speed cells below are read from the Spec fields that were passed to
                ' it.
                If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then

                    DemodCalculations.CalcSpeed(interv, CInt(atd.com.m_NPPoles), CSng(atd.demod.CarrierFreq), atd.demod.Spec.PolePassSpeed, atd.demod.Spec.MechanicalSpeed, atd.demod.Spec.ReflectedSpeed, atd.com.m_Mode)

                Else
                    DemodCalculations.CalcSpeed(interv / 60, CInt(atd.com.m_NPPoles), CSng(atd.demod.CarrierFreq), atd.demod.Spec.PolePassSpeed, atd.demod.Spec.MechanicalSpeed, atd.demod.Spec.ReflectedSpeed, atd.com.m_Mode)
                End If

                ' For asset class id 3 the pole-pass cell shows "-" instead of a value.
                If AssetClassCheck.GetAssetClassId(_refs.Pdo, CInt(atd.com.m_as_type_code)) <> 3 Then
                    sheetView.Cells(CInt(_grPolePass), 1).Text = CStr(atd.demod.Spec.PolePassSpeed)
                Else
                    sheetView.Cells(CInt(_grPolePass), 1).Text = "-"
                End If
                sheetView.Cells(CInt(_grMechanical), 1).Text = CStr(atd.demod.Spec.MechanicalSpeed)
                sheetView.Cells(CInt(_grReflected), 1).Text = CStr(atd.demod.Spec.ReflectedSpeed)

            End If

        Else

            sheetView.Cells(CInt(_grVCursorHZ), 1).Text = ""
            sheetView.Cells(CInt(_grVCursorRPM), 1).Text = ""
            sheetView.Cells(CInt(_grAmpAtVCursor), 1).Text = ""
            sheetView.Cells(CInt(_grPolePass), 1).Text = ""
            sheetView.Cells(CInt(_grMechanical), 1).Text = ""
            sheetView.Cells(CInt(_grReflected), 1).Text = ""

        End If

        GridCursor.Refresh()


    End Sub

    ''' <summary>
    ''' Bolds the header of each alarm band whose range contains the vertical cursor. Nothing is
    ''' bold while the spectrum series is hidden.
    ''' </summary>
    Private Sub UpdateGridAlarms()

        Dim sheetView As FarPoint.Win.Spread.SheetView = Me.GridAlarms.ActiveSheet
        Dim cursorValue As Double
        cursorValue = _chartLineChart_VLine.X.Item(0)

        Dim Ix As Integer
        Dim TolFreq As Double
        Dim ThldLow As Double, ThldHigh As Double


        For Ix = 1 To sheetView.ColumnCount - 1

            ' Row 1 of each column is read as the band's centre and row 2 as its tolerance. The
            ' band runs from centre minus tolerance to centre plus tolerance.
            TolFreq = Global.belmemex.util.MultiLang.TVal(CType(sheetView.Cells(1, Ix).Value, String)) - Global.belmemex.util.MultiLang.TVal(CType(sheetView.Cells(2, Ix).Value, String))

            ThldLow = TolFreq
            TolFreq = Global.belmemex.util.MultiLang.TVal(CType(sheetView.Cells(1, Ix).Value, String)) + Global.belmemex.util.MultiLang.TVal(CType(sheetView.Cells(2, Ix).Value, String))
            ThldHigh = TolFreq


            ' Both ends are inclusive. With centre 100 and tolerance 5, cursor positions 95
            ' through 105 bold the header.
            If (ThldLow <= cursorValue And cursorValue <= ThldHigh And _chartLineChart_Spectrum.Display = SeriesDisplayEnum.Show) Then

                sheetView.Cells(0, Ix).Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
            Else
                sheetView.Cells(0, Ix).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)

            End If

        Next

        GridAlarms.Refresh()
    End Sub


    ''' <summary>
    ''' Flashes the chart label for the selected alarm column. Column 0 is not a band, so it is
    ''' skipped.
    ''' </summary>
    Private Sub HighLightAlarm()

        Dim ChartLabel As C1.Win.C1Chart.Label
        Dim ix As Integer


        If _gridAlarmsSelectedCol = 0 Then Exit Sub

        ChartLabel = chart.ChartLabels(_gridAlarmsSelectedCol)
        ChartLabel.Style.ForeColor = System.Drawing.Color.Red
        ' Steps the bold red font through sizes 30, 26, 22, 18 and 14, refreshing the chart each
        ' time to animate it, then restores 12-point regular blue.
        For ix = 30 To 14 Step -4
            ChartLabel.Style.Font = New System.Drawing.Font("Arial", CInt(ix), FontStyle.Bold)
            chart.Refresh()

        Next
        ChartLabel.Style.Font = New System.Drawing.Font("Arial", 12, FontStyle.Regular)
        ChartLabel.Style.ForeColor = System.Drawing.Color.Blue
        chart.Refresh()


    End Sub

    ''' <summary>
    ''' Shades the column whose band LCOrderSeq equals selectedCol and marks that row BandSelected.
    ''' The default of -1 matches no sequence, so every column turns white and Delete stays
    ''' disabled.
    ''' </summary>
    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)

        If selectedCol = -1 Then

            cmdDeleteBand.Enabled = False
        End If

        ' 0 is the label column, so it is treated as the first band.
        If selectedCol = 0 Then selectedCol = 1

        Dim collGroupAlarmsSpread As FarPoint.Win.Spread.SheetView = Me.GridAlarms.ActiveSheet

        Dim table As DataTable

        Dim i As Integer
        'Sort the table
        Try
            ' The copy supplies the rows and their order, and the live table is then rebuilt from
            ' actualTable. Bands whose centerFreq is above atd.demod.Range are left out of the
            ' rebuilt table.
            table = atd.demod.dsBandAlarms.Tables("BandAlarms").Copy 'Copy the actual data table
            Dim foundRows4() As DataRow = table.Select("centerFreq<=" & atd.demod.Range & "", "LCOrderSeq ASC")
            atd.demod.dsBandAlarms.Tables("BandAlarms").Clear() 'Delete all the rows in the restore table
            Dim rowCounter As Integer = 1
            For i = 0 To foundRows4.Length - 1
                Dim foundRows3() As DataRow = atd.demod.dsBandAlarms.Tables("actualTable").Select("Ordering_seq=" & foundRows4(i).Item("Ordering_seq").ToString)
                If foundRows3.Length > 0 Then
                    ' Sequence numbers are renumbered 1, 2, 3 in sorted order. The write changes
                    ' the actualTable row before ImportRow copies it.
                    foundRows3(0).Item("LCOrderSeq") = rowCounter
                    atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(foundRows3(0)) 'Add the sorted rows
                    rowCounter = rowCounter + 1
                Else

                    ' A sorted row with no match in actualTable is reported and skipped, and
                    ' rowCounter is not advanced for it.
                    Debug.DisplayError(New Exception("Missing a row"))
                End If

            Next
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Dim BandAlarmRowNumber As Integer
        Try


            For i = 1 To collGroupAlarmsSpread.ColumnCount - 1


                ' When the table is empty there is nothing to shade.
                If atd.demod.dsBandAlarms.Tables("BandAlarms").Rows.Count = 0 Then
                    Exit For
                End If

                ' Grid column i is paired with table row i-1, which relies on the grid columns
                ' being in the same order as the sorted table.
                BandAlarmRowNumber = i - 1

                If atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(BandAlarmRowNumber).Item("LCOrderSeq") = selectedCol Then
                    collGroupAlarmsSpread.Columns(i).BackColor = System.Drawing.Color.LightCyan
                    atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(BandAlarmRowNumber).Item("BandSelected") = True
                    ' Default bands in columns 1 to defaultBandAlarmCount can't be deleted. Other
                    ' bands enable Delete only outside view mode.
                    If (i <= atd.demod.defaultBandAlarmCount) Then
                        cmdDeleteBand.Enabled = False

                    Else
                        If _refs.ActiveSelection.appMode <> AppMode.view_mode Then cmdDeleteBand.Enabled = True
                    End If

                Else
                    collGroupAlarmsSpread.Columns(i).BackColor = System.Drawing.Color.White
                    atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(BandAlarmRowNumber).Item("BandSelected") = False
                End If


            Next
            Me.GridAlarms.Refresh()

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub


    'Add Report Information to the DS
    Private Sub AddReportInfo()

        ' Appends seven Name, Display_Name and Value rows to ReportInfo, taking labels from the
        ' first row of DataAnalysis_Header. Rows already in the table are not cleared first.
        Try

            Dim dt As DataTable = atd.demod.Spec.dsChart.Tables("ReportInfo")
            Dim dr As DataRow
            Dim dsLabels As DataSet
            dsLabels = _reportObj.getReportLabelDef()

            dr = dt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim strTitle As String = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.Spec.FormID(atd.com.m_TestTypeId)), "ShortTitle")
            ' The title combines the short report title with the asset name and the displayed test
            ' time, for example "Title (Asset - time)".
            dr("Value") = strTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestName")
            dr("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.Spec.FormID(atd.com.m_TestTypeId)), "FullTitle")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            dr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' The created date is the current local date in MM/dd/yyyy form, while the test date
            ' is copied as stored.
            dr("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestDate"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            dr("Value") = atd.com.m_GMTTestDateTime
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            dr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            dr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dr)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Private Sub AddChartInfo()

        Try
            ' Passes the probe setting label and its value into the chart dataset for the report.
            _chartingObj.AddChartInfo(atd.demod.Spec.dsChart, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    'Add Graph Infomation to the DS
    Private Sub AddGraphInfo()
        ' Adds the single GraphInfo row with Linear data and no scale. UpdateGraphInfo later
        ' changes row 0 of this table, so this must run first.
        Try
            Dim dt As DataTable = atd.demod.Spec.dsChart.Tables("GraphInfo")
            Dim dr As DataRow
            Dim dsLabels As DataSet
            dsLabels = _reportObj.getReportLabelDef()

            dr = dt.NewRow
            dr("ShowGraph") = "True"
            dr("Name") = "Demod Spectrum"
            dr("Type") = "XYPlot"

            dr("Displayed_Data") = "Linear"
            dr("Scale_Display_Name") = dsLabels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            dr("Scale") = ""

            dt.Rows.Add(dr)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Private Sub UpdateGraphInfo()

        Try
            Dim dt As DataTable = atd.demod.Spec.dsChart.Tables("GraphInfo")

            ' Any plot mode other than LinearPlot is reported as "DB".
            If atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot Then
                dt.Rows(0)("Displayed_Data") = "Linear"
            Else
                dt.Rows(0)("Displayed_Data") = "DB"
            End If

            ' Scale index 0 is stored as an empty Scale. Any other index stores the selected item
            ' itself.
            If CboScale.SelectedIndex = 0 Then
                dt.Rows(0)("Scale") = ""
            Else
                dt.Rows(0)("Scale") = CboScale.SelectedItem
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Private Sub InitializeNamePlateData()
    End Sub
#End Region

    ''' <summary>Snaps the vertical cursor to the spectrum's peak within the Tolerance box's lines of it, then shows its values.</summary>
    Private Sub cmdSnaper_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cmdSnaper.MouseDown
        Try
            Dim series As C1.Win.C1Chart.ChartDataSeries = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(0)
            ' The tolerance passed is the combo index plus 3, so the first entry searches with 3.
            Dim x As Double = _chartingObj.GetPeakAtX(series, _chartLineChart_VLine.X(0), cboTol.SelectedIndex + 3)
            _chartingObj.MoveVerticle(_chartLineChart_VLine, x)
            ' An empty direction matches no case in MoveCursor, so this call only refreshes the
            ' cursor and alarm grids for the new position.
            MoveCursor("")
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
End Class

