' Checks a measured value against the over-range limits in the data store's overrange_list table
' and then, unless the value was clamped to a limit, runs alert/alarm detection on it. CheckValue
' is the entry point. It calls CheckForOverRange only while the lead-check status is 0. It then
' hands the possibly replaced RawData, display text and colour to AlarmDetection, and stores the
' returned AlarmDisplay and text on the caller's TestResult. Both methods read the
' MceTestDataStore and ReferenceObjects given to the constructor.
Imports belmemex.util
Imports belmemex.util.General

Namespace belmemex.mce
Public Class CheckValues

    Public Sub New(ByRef data As MceTestDataStore, ByRef refs As ReferenceObjects)
        _data = data
        _refs = refs
    End Sub

    ''' <summary>
    ''' DataStatus 2 means the reading reached an over-range limit. In that case RawData,
    ''' DisplayText and belmemex_mloc_over_id are taken from the matching limit row.
    ''' </summary>
    Public Sub CheckValue(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByVal BelmeMexMlocTypeID As Integer, ByRef RawData As Single, _
        Optional ByVal Row As Integer = Nothing, Optional ByVal IsRow As Boolean = False, _
        Optional ByVal RefValue As Single = Nothing, Optional ByVal IsRef As Boolean = False, _
        Optional ByRef DisplayText As String = "", Optional ByRef LCStatus As Integer = Nothing, _
        Optional ByVal belmemex_tech_type_id As Integer = 1, Optional ByRef testResult As TestResult = Nothing)

        Dim DisplayColor As Integer
        ' A nonzero LCStatus skips the limit lookup and forces DataStatus to 2; a zero one is
        ' replaced by the status the lookup produces (0, 1 or 2).
        If LCStatus = 0 Then
            Call CheckForOverRange(DataStatus, belmemex_mloc_over_id, DisplayText, DisplayColor, BelmeMexMlocTypeID, RawData, RefValue, IsRef, belmemex_tech_type_id)
            LCStatus = DataStatus
        Else
            DataStatus = 2
        End If

        ' Alarm detection runs when the value was not clamped, or when LCStatus is 1. With
        ' LCStatus 0 on entry, a limit hit makes both 2 and skips detection; a lookup that threw
        ' leaves both at 1 and still runs it.
        If DataStatus <> 2 Or LCStatus = 1 Then
            Dim detection As New AlarmDetection(_refs)
            Dim alarm As AlarmDisplay = detection.AddAlertAlarm(_data, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
            If testResult IsNot Nothing Then
                testResult.AlertAlarm = alarm
            End If
        End If
        ' Copies the display text, as it stands after the checks, onto the result.
        If IsRow Then
            If testResult IsNot Nothing Then
                testResult.n = DisplayText
            End If
        End If
    End Sub

    Protected Sub CheckForOverRange(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayVal As String, ByRef DisplayColor As Integer, ByVal BelmeMexMlocTypeID As Integer, _
        ByRef RawData As Single, _
        Optional ByVal RefValue As Single = Nothing, Optional ByVal IsRef As Boolean = Nothing, _
         Optional ByVal belmemex_tech_type_id As Integer = 1)
        Try

            ' Starts at 1 so that an exception before any limit matches leaves the status at 1; 0
            ' is set only after both bounds are passed.
            DataStatus = 1

            Dim UOvrValue As Single
            Dim LOvrValue As Single
            Dim rows As DataRow()
            ' Tech class 1 is fixed in the filter; with IsRef the row must also match RefValue,
            ' which the inductance reading sets to the test frequency.
            If IsRef Then
                Dim boundaryQuery As String = "belmemex_tech_class_id = '" & 1 & "' And belmemex_tech_type_id = '" & belmemex_tech_type_id & "' And " & _
                    "belmemex_mloc_type_id = '" & BelmeMexMlocTypeID & "' And ref_value = '" & RefValue & "' And " & _
                    "boundary = 'U'"
                rows = _data.OverRangeDataSet.Tables("overrange_list").Select(boundaryQuery)
            Else
                rows = _data.OverRangeDataSet.Tables("overrange_list").Select("belmemex_tech_class_id = '" & 1 & "' And belmemex_tech_type_id = '" & belmemex_tech_type_id & "' And " & _
                    "belmemex_mloc_type_id = '" & BelmeMexMlocTypeID & "' And " & _
                    "boundary = 'U'")
            End If
            ' Only the first matching upper row is used and the bound is inclusive: with ovr_value
            ' 100, a reading of 100 or 120 is replaced by that row's plot_value and takes its over
            ' id, display text and colour. It sets status 2 and returns before the lower bound is
            ' looked at.
            If rows.Length > 0 Then
                UOvrValue = rows(0)("ovr_value")
                If RawData >= UOvrValue Then
                    RawData = rows(0)("plot_value")
                    belmemex_mloc_over_id = rows(0)("belmemex_mloc_ovr_id")
                    DataStatus = 2
                    DisplayVal = rows(0)("display")
                    DisplayColor = convertRGBStringToInteger(rows(0)("display_color"))
                    Return
                End If
            End If

            If IsRef Then
                Dim boundaryQuery As String = "belmemex_tech_class_id = '" & 1 & "' And belmemex_tech_type_id = '" & belmemex_tech_type_id & "' And " & _
                    "belmemex_mloc_type_id = '" & BelmeMexMlocTypeID & "' And ref_value = '" & RefValue & "' And " & _
                    "boundary = 'L'"
                rows = _data.OverRangeDataSet.Tables("overrange_list").Select(boundaryQuery)
            Else
                rows = _data.OverRangeDataSet.Tables("overrange_list").Select("belmemex_tech_class_id = '" & 1 & "' And belmemex_tech_type_id = '" & belmemex_tech_type_id & "' And " & _
                    "belmemex_mloc_type_id = '" & BelmeMexMlocTypeID & "' And " & _
                    "boundary = 'L'")
            End If
            ' The lower bound is also inclusive: with ovr_value 10, a reading of 10 or 5 is
            ' clamped, while a reading of 50 between bounds 10 and 100 falls through to status 0.
            If rows.Length > 0 Then
                LOvrValue = rows(0)("ovr_value")
                If RawData <= LOvrValue Then
                    RawData = rows(0)("plot_value")
                    belmemex_mloc_over_id = rows(0)("belmemex_mloc_ovr_id")
                    DataStatus = 2
                    DisplayVal = rows(0)("display")
                    DisplayColor = convertRGBStringToInteger(rows(0)("display_color"))
                    Return
                End If
            End If
            DataStatus = 0
        Catch ex As Exception
            ' Errors are shown and swallowed; callers see only the status left behind.
            Call Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private _data As MceTestDataStore
    Private _refs As ReferenceObjects
End Class
End Namespace
