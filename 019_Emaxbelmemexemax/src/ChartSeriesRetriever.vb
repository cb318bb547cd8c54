''' <summary>
''' Both look-ups walk the collection in order and return the first series that matches, so a
''' later series with the same label or tag is never returned.
''' </summary>
Public Class ChartSeriesRetriever

    ''' <summary>
    ''' Searches a collection of chart data series and returns the one with the associated label
    ''' </summary>
    ''' <param name="seriesName">string specifying the label of the series that we are looking for</param>
    ''' <param name="collection">Collection of chartdataserices that we are searching</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSeriesWithLabel(ByRef collection As C1.Win.C1Chart.ChartDataSeriesCollection, ByVal seriesName As String) As C1.Win.C1Chart.ChartDataSeries
        Dim dataSeries As C1.Win.C1Chart.ChartDataSeries
        Try
            'First need to determine which of the main series we are trying to modify
            For Each data As C1.Win.C1Chart.ChartDataSeries In collection
                ' Series without a label are skipped. No match, an empty collection or any
                ' error gives Nothing, so callers must check for it.
                If Not data.Label Is Nothing Then
                    If data.Label = seriesName Then
                        dataSeries = data
                        Return dataSeries
                    End If
                End If
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "Couldnt find the right series")
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Searches a collection of chart data series and returns the one with the associated Tag property
    ''' </summary>
    ''' <param name="seriesTagName">string specifying the tag of the series that we are looking for</param>
    ''' <param name="collection">Collection of chartdataserices that we are searching</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSeriesWithTag(ByRef collection As C1.Win.C1Chart.ChartDataSeriesCollection, ByVal seriesTagName As String) As C1.Win.C1Chart.ChartDataSeries
        Dim dataSeries As C1.Win.C1Chart.ChartDataSeries
        Try
            'First need to determine which of the main series we are trying to modify
            For Each data As C1.Win.C1Chart.ChartDataSeries In collection
                ' Tag is an Object, so this comparison is made at run time. A Tag that cannot
                ' be compared with a string raises an error, which ends the search and returns
                ' Nothing.
                If Not data.Tag Is Nothing Then
                    If data.Tag = seriesTagName Then
                        dataSeries = data
                        Return dataSeries
                    End If
                End If
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "Couldnt find the right series")
        End Try

        Return Nothing

    End Function
End Class
