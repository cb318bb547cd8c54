' Reads band-alarm rows from the demod data set, keeps those whose center frequency is within the
' instrument range, and draws each band on a C1Chart as colored boxes, optionally listing the
' bands in a FarPoint grid with one column per band. LoadIntoChart drives the work: it renumbers
' the BandAlarms table, reserves secondary-group series and grid columns, rescales the Y axes,
' then calls AddGraphicalAlarmBandsToChart for each band. That method hands every box to
' AlarmBox.Draw together with the charting reference given to the constructor.
Imports ZenroLin.belmemex.emax
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread

Public Class BandAlarmLoader
    Public Property ATD As ActiveTestData
    ''' <summary>
    ''' Passed unchanged as the first argument of every AlarmBox.Draw call.
    ''' </summary>
    Private _chartingRef As Object

    Public Sub New(ByRef atd As ActiveTestData, ByRef chartingRef As Object)
        Me.ATD = atd
        _chartingRef = chartingRef
    End Sub

    ''' <summary>
    ''' Returns True on every path that completes; when GridAlarms is Nothing only the chart is
    ''' updated.
    ''' </summary>
    Public Function LoadIntoChart(chart As C1Chart, Optional ByRef GridAlarms As FpSpread = Nothing) As Boolean
        'This Function will read the BandAlarm table and draw the bands with bar filled rectangles.
        Dim interf As Object = ATD.GetUIRef.getComponentRef("Charting")
        Dim i As Integer, newrow As Integer
        chart.ChartArea.PlotArea.AlarmZones.Clear()
        Dim bandName As String = ""
        Dim centerFrequency, frequencyRange As Single
        Dim minFrequency, maxFrequency As Single
        Dim alertLevel, alarmLevel As Single
        Dim alertLineLevel, alarmLineLevel As Single
        Dim isRcrdAlarmExists As Boolean
        Dim speedmultiplier As Short = 1
        ' In that speed mode every frequency is multiplied by 60 (a centerFreq of 25 shows as
        ' 1500); the alarm and alert levels are not scaled.
        If (ATD.demod.Spec.Speed_CurrentMode = ATD.demod.Spec.SpeedMode_RMS) Then speedmultiplier = 60

        Dim ds As DataSet = ATD.demod.dsBandAlarms
        interf.MatchYScales(chart, ATD.demod.Spec.chGroup_Prm)

        ' -- Sort rows by center freq then filter for less than instrument range
        Dim dt As DataTable = ds.Tables("actualTable").Copy
        Dim dr() As DataRow
        ' The filter is built by string concatenation, so the range value's string form becomes
        ' part of the Select expression.
        dr = dt.Select("centerFreq<=" & ATD.demod.Range, "LCOrderSeq ASC")   ' sort according to LCOrderSeq
        '--- Clear existing data in dsBandAlarms.BandAlarms
        ds.Tables("BandAlarms").Clear()

        ' BandAlarms is empty after Clear, so Rows(newrow) is the row just imported; renumbering
        ' closes gaps left by the filter, e.g. sequences 2, 5, 7 become 1, 2, 3.
        For newrow = 0 To dr.Length - 1
            ds.Tables("BandAlarms").ImportRow(dr(newrow))
            ds.Tables("BandAlarms").Rows(newrow)("LCOrderSeq") = newrow + 1
        Next
        ' This array, taken from the data set's first table with the same filter and order, drives
        ' everything below.
        Dim rows() As DataRow = ds.Tables(0).Select("centerFreq<=" & ATD.demod.Range, "LCOrderSeq ASC")

        chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.SeriesList.Clear()
        Dim sv As SheetView = Nothing
        If GridAlarms IsNot Nothing Then
            ' One column per band plus column 0; ClearRange starts at column 1, so column 0 keeps
            ' its labels.
            SetGridAlarmsColumns(GridAlarms, rows.Length)
            sv = GridAlarms.ActiveSheet
            sv.ClearRange(0, 1, sv.RowCount, sv.ColumnCount, True)
        End If

        ' Two series per band are reserved in the secondary chart group.
        SetChartAlertAlarms(chart, CShort(rows.Length * 2))

        ' First pass only gathers the largest level; starting at 0 means all-negative dB levels
        ' leave it at 0.
        Dim maxYvalue As Double = 0 '--- this section is just to find the maximum y value of the band alarms
        For i = 0 To rows.GetUpperBound(0)
            bandName = rows(i)("BandName")
            centerFrequency = CSng(rows(i)("centerFreq") * speedmultiplier)
            frequencyRange = CSng(rows(i)("freqRange") * speedmultiplier)
            minFrequency = CSng(rows(i)("minFreq") * speedmultiplier)
            maxFrequency = CSng(rows(i)("maxFreq") * speedmultiplier)

            Select Case ATD.demod.Spec.PlotMode
                Case ATD.demod.Spec.LinearPlot
                    alarmLevel = CSng(rows(i)("alarmLevel"))
                    alertLevel = CSng(rows(i)("alertLevel"))
                    alarmLineLevel = CSng(rows(i)("alarmLineLevel"))
                    alertLineLevel = CSng(rows(i)("alertLineLevel"))
                Case ATD.demod.Spec.dBPlot
                    alarmLevel = CSng(rows(i)("dbalarmLevel"))
                    alertLevel = CSng(rows(i)("dbalertLevel"))
                    alarmLineLevel = CSng(rows(i)("dbalarmLineLevel"))
                    alertLineLevel = CSng(rows(i)("dbalertLineLevel"))
            End Select

            maxYvalue = Math.Max(maxYvalue, alarmLevel)
            maxYvalue = Math.Max(maxYvalue, alertLevel)
            maxYvalue = Math.Max(maxYvalue, alarmLineLevel)
            maxYvalue = Math.Max(maxYvalue, alertLineLevel)
        Next

        '--- Scale the Y axis to accomodate the alarm values
        If ATD.demod.Spec.PlotMode = ATD.demod.Spec.LinearPlot Then
            ' Linear mode: the top becomes the largest of primary series 0's MaxY, the band levels
            ' and the secondary group's MaxY, plus 10%; a largest value of 8 gives an axis max of
            ' 8.8.
            Dim MaxValue As Double = chart.ChartGroups(ATD.demod.Spec.chGroup_Prm).ChartData.SeriesList(0).MaxY
            MaxValue = Math.Max(MaxValue, maxYvalue)
            If MaxValue < chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.MaxY Then MaxValue = chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.MaxY
            chart.ChartArea.AxisY.Max = MaxValue + MaxValue * 0.1
            chart.ChartArea.AxisY2.Max = MaxValue + MaxValue * 0.1
        Else
            ' dB mode: the lower of the two minimums is pushed out by 5%, so -80 becomes -84; a
            ' positive minimum would move up instead.
            Dim MinValue As Double = chart.ChartGroups(ATD.demod.Spec.chGroup_Prm).ChartData.SeriesList(0).MinY
            If MinValue > chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.MinY Then MinValue = chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.MinY
            chart.ChartArea.AxisY.Min = MinValue + MinValue * 0.05
            chart.ChartArea.AxisY2.Min = MinValue + MinValue * 0.05
        End If

        ' Second pass rereads the same values to fill the grid and draw the boxes now that the
        ' axes are scaled.
        For i = 0 To rows.GetUpperBound(0)
            bandName = rows(i)("BandName")
            centerFrequency = CSng(rows(i)("centerFreq") * speedmultiplier)
            frequencyRange = CSng(rows(i)("freqRange") * speedmultiplier)
            minFrequency = CSng(rows(i)("minFreq") * speedmultiplier)
            maxFrequency = CSng(rows(i)("maxFreq") * speedmultiplier)

            '--- Set the alarm levels. Use Linear or dB, depending upon the mode
            Select Case ATD.demod.Spec.PlotMode
                Case ATD.demod.Spec.LinearPlot
                    alarmLevel = CSng(rows(i)("alarmLevel"))
                    alertLevel = CSng(rows(i)("alertLevel"))
                    alarmLineLevel = CSng(rows(i)("alarmLineLevel"))
                    alertLineLevel = CSng(rows(i)("alertLineLevel"))
                Case ATD.demod.Spec.dBPlot
                    alarmLevel = CSng(rows(i)("dbalarmLevel"))
                    alertLevel = CSng(rows(i)("dbalertLevel"))
                    alarmLineLevel = CSng(rows(i)("dbalarmLineLevel"))
                    alertLineLevel = CSng(rows(i)("dbalertLineLevel"))
            End Select

            Dim cell As Cells = Nothing
            If GridAlarms IsNot Nothing Then
                ' Band i goes in column i+1; the Tag keeps the unscaled stored strings for center,
                ' range and peak frequency, while rows 0 to 2 show the name and the scaled center
                ' and range.
                newrow = i + 1
                cell = sv.Cells
                sv.Columns(newrow).Tag = {CStr(rows(i)("centerFreq")), CStr(rows(i)("freqRange")), CStr(rows(i)("peakFreq"))}
                cell(0, newrow).Text = bandName
                cell(1, newrow).Text = Format(centerFrequency, "0.####")
                cell(2, newrow).Text = Format(frequencyRange, "0.####")
            End If

            ' A zero level counts as unset, so its grid cell (row 3 for alarm, row 4 for alert)
            ' stays blank.
            If alarmLevel <> 0 Then
                If GridAlarms IsNot Nothing Then cell(3, newrow).Text = Format(alarmLevel, "0.####")
                isRcrdAlarmExists = True
            End If
            If alertLevel <> 0 Then
                If GridAlarms IsNot Nothing Then cell(4, newrow).Text = Format(alertLevel, "0.####")
                isRcrdAlarmExists = True
            End If

            '--- Draw the bars in the correct series through the charting object
            AddGraphicalAlarmBandsToChart(chart, bandName, centerFrequency, frequencyRange, alertLevel, alarmLevel, alertLineLevel, alarmLineLevel)
        Next
        ' Applied once, after all bands are drawn.
        interf.SetAxisAnnoFormat(chart.ChartArea.AxisY2)
        Return True
    End Function

    Private Sub SetChartAlertAlarms(ByRef chart As C1Chart, ByVal TotAlarms As Short)
        Try
            chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.SeriesList.Clear()
            With chart.ChartGroups(ATD.demod.Spec.chGroup_Sec).ChartData.SeriesList
                ' Adds series until the count reaches TotAlarms; with no bands the group is left
                ' empty after Clear.
                While TotAlarms > .Count
                    Dim ds As New ChartDataSeries
                    ds.SymbolStyle.Shape = SymbolShapeEnum.None
                    ds.LineStyle.Pattern = LinePatternEnum.Solid
                    ds.LineStyle.Thickness = 1
                    .Add(ds)
                End While
            End With
        Catch ex As Exception
            ' The exception is reported and swallowed, so LoadIntoChart goes on with whatever
            ' series were added.
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub


    Private Sub SetGridAlarmsColumns(ByVal GridAlarms As FpSpread, ByVal TotColumns As Short)
        Dim ColCount As Short = GridAlarms.ActiveSheet.ColumnCount
        ' Column 0 is reserved, so the sheet needs one more column than there are bands.
        GridAlarms.ActiveSheet.Columns.Count = TotColumns + 1 'cast to grid (cell(0,0) has no value) 
        Dim newcol As Short, newrow As Short
        With GridAlarms.ActiveSheet.Cells
            ' New columns copy font and alignment from column 1 row by row; with fewer than two
            ' bands this loop does not run.
            For newcol = 2 To TotColumns
                For newrow = 0 To GridAlarms.ActiveSheet.RowCount - 1
                    .Item(newrow, newcol).Font = .Item(newrow, 1).Font
                    .Item(newrow, newcol).HorizontalAlignment = .Item(newrow, 1).HorizontalAlignment
                    .Item(newrow, newcol).VerticalAlignment = .Item(newrow, 1).VerticalAlignment
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Each AlarmBox.Draw call passes the upper level before the lower one and the upper frequency
    ''' before the lower one; AxisToUse defaults to the primary Y axis.
    ''' </summary>
    Public Sub AddGraphicalAlarmBandsToChart(ByRef chart As C1Chart, ByVal bandName As String, ByVal centerFrequency As Double,
                             ByVal frequencyRange As Double, ByVal alertLevel As Double, ByVal alarmLevel As Double,
                             ByVal alertLineLevel As Double, ByVal alarmLineLevel As Double, Optional ByRef AxisToUse As Axis = Nothing)
        If AxisToUse Is Nothing Then AxisToUse = chart.ChartArea.AxisY
        ' frequencyRange is a half-width: center 100 and range 5 give a box from 95 to 105.
        Dim selectMinFreq As Double = centerFrequency - frequencyRange
        Dim selectMaxFreq As Double = centerFrequency + frequencyRange
        ' No alert and no alarm gives one gray box over the full axis height; an alarm alone gives
        ' gray up to the alarm line and red above it.
        If alertLevel = 0 Then
            If alarmLevel = 0 Then
                AlarmBox.Draw(_chartingRef, chart, bandName & "_basicNoBands", Color.LightGray, AxisToUse.Max, AxisToUse.Min, selectMaxFreq, selectMinFreq, AxisToUse)
            Else
                AlarmBox.Draw(_chartingRef, chart, bandName & "_bottom", Color.LightGray, alarmLineLevel, AxisToUse.Min, selectMaxFreq, selectMinFreq, AxisToUse)
                AlarmBox.Draw(_chartingRef, chart, bandName & "AlarmLine", Color.Red, AxisToUse.Max, alarmLineLevel, selectMaxFreq, selectMinFreq, AxisToUse)
            End If
        Else
            ' With an alert set, gray runs up to the alert line and gold above it, up to the axis
            ' max or, when an alarm is also set, up to alarmLevel, with red drawn from
            ' alarmLineLevel to the axis max.
            AlarmBox.Draw(_chartingRef, chart, bandName & "_bottom", Color.LightGray, alertLineLevel, AxisToUse.Min, selectMaxFreq, selectMinFreq, AxisToUse)
            If alarmLevel = 0 Then
                AlarmBox.Draw(_chartingRef, chart, bandName & "AlertLine", Color.Gold, AxisToUse.Max, alertLineLevel, selectMaxFreq, selectMinFreq, AxisToUse)
            Else
                AlarmBox.Draw(_chartingRef, chart, bandName & "AlertLine", Color.Gold, alarmLevel, alertLineLevel, selectMaxFreq, selectMinFreq, AxisToUse)
                AlarmBox.Draw(_chartingRef, chart, bandName & "AlarmLine", Color.Red, AxisToUse.Max, alarmLineLevel, selectMaxFreq, selectMinFreq, AxisToUse)
            End If
        End If
        ' Called once per band, so LoadIntoChart refreshes the chart once for every row it draws.
        chart.Refresh()
    End Sub

End Class
