' Draws harmonic markers on a spectrum chart. DisplayHarmonics first removes earlier markers. It
' then steps through multiples of the fundamental frequency and maps each one to a sample index in
' the chosen spectrum series. At that sample it adds a one-point vertical-line series to the
' secondary chart group. Every marker carries the HARMONIC tag, so RemoveSeriesWithTag can clear
' markers from both chart groups. DisplayAndFocusOn5thHarmonic draws the markers, zooms, and then
' calls CenterOnPoint to recenter the X axis on five times the fundamental and move a vertical
' cursor there.
Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax
Public Class RotEvalGraph

    Const HARMONICS_TAG As String = "HARMONIC"

    Public Shared Sub DisplayHarmonics(ByRef ui As Object, atd As ActiveTestData, ByRef c1_chart As C1Chart, Optional series_to_display_on As Integer = 0)
        RemoveSeriesWithTag(c1_chart, HARMONICS_TAG)

        ' Passing -1 as the series only clears the old markers and draws nothing.
        If series_to_display_on <> -1 Then
            Dim points_per_hertz As Single
            Dim min_index As Integer = c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MinX
            Dim max_index As Integer = c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MaxX
            Dim max_hz As Integer = max_index
            Dim index_prev As Long

            Dim index As Long = c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(series_to_display_on).X.Length
            ' MaxX is treated as the top frequency, so this is samples per X unit. For example,
            ' 4096 samples with MaxX 2000 gives 2.048, and a 300 Hz harmonic maps to index 614.4,
            ' stored as 614.
            points_per_hertz = index / max_hz

            Dim x As Integer = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
            ' A zero fundamental would never advance x, so the loop would not end.
            If x = 0 Then Exit Sub
            Dim floatX() As Single = New Single(0) {}
            Dim floatY() As Single = New Single(0) {}

            Dim LT_1200 As Boolean = False
            If isDataPSeries(atd) = True Then LT_1200 = True
            Dim calibration_Factor = 0.99785
            ' The shrink applies only to P-series data at or above 150 Hz, and only when the
            ' sample rate is at least 1200. Otherwise the factor stays 1. For example, 614 ×
            ' 0.99785 = 612.7, stored as 613.
            If atd.RotEval.SampFreq < 1200 Then calibration_Factor = 1.0

            While x <= max_hz
                ' Harmonics below the axis minimum get no marker, but the loop still advances past
                ' them.
                If x >= min_index Then

                    Dim ss As New ChartDataSeries
                    ss.Display = SeriesDisplayEnum.Show
                    ss.LegendEntry = False
                    ss.SymbolStyle.Color = Color.LimeGreen
                    ss.SymbolStyle.Size = 16
                    ss.SymbolStyle.Shape = SymbolShapeEnum.VerticalLine
                    ss.Tag = HARMONICS_TAG

                    index_prev = x * points_per_hertz
                    If LT_1200 = True Then
                        If x >= 150 Then
                            index_prev = index_prev * calibration_Factor
                        End If
                    End If

                    ' Rounding or a MaxX that is larger than the sample count could point past the
                    ' last sample, so the index is clamped to the final element.
                    If index_prev > index - 1 Then index_prev = index - 1
                    floatX(0) = CSng(c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(series_to_display_on).X(index_prev))
                    floatY(0) = CSng(c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(series_to_display_on).Y(index_prev))
                    ss.X.CopyDataIn(floatX)
                    ss.Y.CopyDataIn(floatY)
                    ' Values are read from the primary group's series, but the marker is added to
                    ' the secondary group.
                    c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList.Add(ss)

                End If
                x = x + atd.RotEval.Spec.MaxAmpFreq1_Spectrum
            End While
        Else
            Debug.WriteLine("Didnt select a spectrum, can't graph. No Error thrown though.")
        End If
    End Sub

    Public Shared Sub HideHarmonics(ByRef c1_chart As C1Chart)
        RemoveSeriesWithTag(c1_chart, HARMONICS_TAG)
    End Sub

    Public Shared Sub DisplayAndFocusOn5thHarmonic(ByRef c1_chart As C1Chart, ByRef charting As Object, atd As ActiveTestData, Optional zoom_level As Integer = 2)
        Dim harmonic_to_focus_on As Single = atd.RotEval.Spec.MaxAmpFreq1_Spectrum * 5
        DisplayHarmonics(Nothing, atd, c1_chart, 0)

        charting.ChartZoom(c1_chart.ChartArea.AxisX, c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), zoom_level)
        CenterOnPoint(c1_chart, charting, atd, harmonic_to_focus_on) 'Put it here twice... just in case. Sometimes it gets messed up the first time because the chart isnt showing everything if it wasnt already zoomed
        If zoom_level > 0 Then
            CenterOnPoint(c1_chart, charting, atd, harmonic_to_focus_on) 'put it here twice... just in case.
        End If
    End Sub

    Private Shared Sub MoveVerticalCursorToPoint(c1_chart As Object, ByRef charting_ref As Object, ByRef atd As ActiveTestData, point_to_focus_on As Single)
        Dim ds As ChartDataSeriesCollection = c1_chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        ' The cursor always tracks the seventh series of the primary group. With fewer series this
        ' call throws, and CenterOnPoint's handler catches it.
        Dim single_ds As ChartDataSeries = ds(6)
        charting_ref.MoveVerticle(single_ds, point_to_focus_on)
    End Sub

    Public Shared Sub RemoveSeriesWithTag(ByRef c1_chart As C1Chart, tag_name As String)
        ' Groups 0 and 1 are both scanned, whichever one holds the markers.
        For g As Integer = 0 To 1
        Dim ds_coll As ChartDataSeriesCollection = c1_chart.ChartGroups(g).ChartData.SeriesList
        Try
            ' Matches are gathered first and removed afterwards, because removing while indexing
            ' would shift later items and skip some.
            Dim list_of_series_with_tag As New List(Of ChartDataSeries)
            For i As Integer = 0 To ds_coll.Count - 1
                If ds_coll.Item(i).Tag = tag_name Then
                    list_of_series_with_tag.Add(ds_coll(i))
                End If
            Next
            For Each ds In list_of_series_with_tag
                ds_coll.Remove(ds)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Next
    End Sub

    Public Shared Sub CenterOnPoint(ByRef c1_chart As C1Chart, ByRef charting_ref As Object, atd_ref As ActiveTestData, point As Integer)

        Try


            ' This is half the current visible width. For example, an axis of 0 to 400 gives 200,
            ' so centering on 1000 yields 800 to 1200.
            Dim visible_range As Integer = (c1_chart.ChartArea.AxisX.Max - c1_chart.ChartArea.AxisX.Min) / 2
            Dim new_min = point - visible_range
            Dim new_max = point + visible_range
            ' Clamping only the minimum makes a window near zero narrower instead of shifting it.
            If new_min < 0 Then new_min = 0

            Dim single_ds As ChartDataSeries = Nothing
            ' The first shown series in the primary group supplies the last X value. If no series
            ' is shown, the axis is left as it is.
            For Each ds As ChartDataSeries In c1_chart.ChartGroups(atd_ref.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
                If ds.Display = SeriesDisplayEnum.Show Then
                    single_ds = ds
                    Exit For
                End If
            Next

            If single_ds Is Nothing Then
                Exit Sub
            End If

            Dim index = single_ds.Length
            Dim highest_frequency_visible = single_ds.X(index - 1)
            ' If the window runs past the data, the maximum becomes series 0's MaxX in group 0,
            ' but never more than the current axis maximum.
            If new_max > highest_frequency_visible Then
                new_max = c1_chart.ChartGroups(0).ChartData(0).MaxX
                If new_max > c1_chart.ChartArea.AxisX.Max Then
                    new_max = c1_chart.ChartArea.AxisX.Max
                End If
            End If

            c1_chart.ChartArea.AxisX.Min = new_min
            c1_chart.ChartArea.AxisX.Max = new_max
            MoveVerticalCursorToPoint(c1_chart, charting_ref, atd_ref, point)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Shared Function isDataPSeries(atd As ActiveTestData) As Boolean
        ' This is true only online, when a scalar row has belmemex_tech_type_id 2.
        Select Case atd.com.m_Mode
            Case Mode.online
                Dim selectCFS = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_tech_type_id = 2")
                If selectCFS.Length > 0 Then
                    Return True
                End If
            Case Mode.offline
                Return False
        End Select
        ' Any mode other than online falls through to False, as does online data with no matching
        ' row.
        Return False
    End Function
End Class
