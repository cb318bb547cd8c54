Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormHistorian

    ''' <summary>
    ''' Fetches and plots the latest window of the chosen KPI (_hoursToFetch hours up to now) for the asset
    ''' or segment: from the CSV source in diagnostic mode, otherwise from the process layer's time series
    ''' (getRecentSeriesByHours / ...OnSegment, whose data is the series as dataset XML in base64).
    ''' </summary>
    Private Sub FetchTicksRecent()
        Try
            If TryServeCsvRecent(INTERVALTYPE.Hour, _hoursToFetch) Then Exit Sub
            ' The process layer's hours call takes the window in days and the tick in hours (one-hour ticks here).
            Dim days As Integer = CInt(Math.Ceiling(_hoursToFetch / 24.0))
            Dim hours As Integer = 1
            Dim time_series As Object = _pl.TimeSeries_interface()
            Dim series As ProcessLayerDef.TimeSeries.TimeSeries
            If isSegment Then
                series = time_series.getRecentSeriesByHoursOnSegment(historianUUID, selectedKPI, selectedSectionID, CInt(historianTestTypeID), days, hours, tzOffset, aggregateFunction)
            Else
                series = time_series.getRecentSeriesByHours(historianUUID, selectedKPI, selectedSectionID, CInt(historianTestTypeID), days, hours, tzOffset, aggregateFunction)
            End If
            Dim ds As New DataSet
            If series IsNot Nothing AndAlso Not String.IsNullOrEmpty(series.data) Then ds.ReadXml(New IO.StringReader(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(series.data))))
            ParseAndPlotData(ds, DataMergeMode.Replace, True)
        Catch ex As Exception
            Debug.DisplayError(ex, "FetchTicksRecent")
            ShowEmptyState()
        End Try
    End Sub

    ''' <summary>The latest window for an interval kind and duration (minutes: hours of minute ticks, hours: days of hourly ticks, and so on), then plotted.</summary>
    Private Sub getTimeToGraphRecent(ByVal interval_kind As INTERVALTYPE, ByVal duration As Integer, ByVal interval As Integer)
        _hoursToFetch = CInt(Math.Max(1, GetSpanForInterval(interval_kind, duration).TotalHours))
        FetchTicksRecent()
    End Sub

End Class
End Namespace
