''' <summary>
''' Turns scalar test data into display text for the waterfall list view. The status code of the
''' matching row decides whether the value is formatted by its resolution or looked up as alert or
''' alarm text through the reference passed in.
''' </summary>
Public Class WaterfallFormHelper
    Private Property DataDS As DataSet
    Private Property AlertAlarmRef
    Sub New(ds As DataSet, ByRef alertAlarmRef As Object)
        DataDS = ds
        Me.AlertAlarmRef = alertAlarmRef
    End Sub

    Function GetFormattedScalarValueForDataPoint(gmt_event As String, belmemex_mloc_id As Integer) As String

        ' The id is matched against the mloc type column; when several rows match, only the first
        ' is shown.
        Dim results() As DataRow = DataDS.Tables("q_belmemex_test_scalar_data").Select(String.Format("gmt_event = '{0}' AND belmemex_mloc_type_id = {1}", gmt_event, belmemex_mloc_id))
        If results.Length > 0 Then
            Return GetCorrectDataPointText(results(0))
        End If
        Debug.Warning("Returned no rows when getting the scalar values for display in the listview chart in waterfall")
        Return ""
    End Function

    Private Function GetCorrectDataPointText(row As DataRow) As String
        ' Status 0 is a numeric value; 1, 2 and 3 go to the exception, overrange and text lookups,
        ' and any other code shows "Unknown".
        Select Case row.Item("lc_status").ToString()
            Case "0"
                Return Global.belmemex.common.ResolutionFormatter.FormatValueForResolutionWithRefLookup(row.Item("data_value"), row.Item("belmemex_mloc_type_id"), row.Item("decimal_point"), DataDS.Tables("q_belmemex_test_event_num_data"))
            Case "1"
                Return AlertAlarmRef.lookupException(row.Item("data_value"), "")
            Case "2"
                Return AlertAlarmRef.lookupOverange(row.Item("data_value"), row.Item("lc_status"))
            Case "3"
                Return AlertAlarmRef.lookupText(row.Item("data_value"), "")
        End Select
        Return "Unknown"
    End Function

End Class
