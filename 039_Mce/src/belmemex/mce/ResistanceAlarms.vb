' Picks the alarm text and colour shown for a resistance result from the state of an
' MceTestDataStore. A user stop or a low-limit error takes its text from the late-bound "Alert
' Alarm" component's exception lookup. Otherwise the resistance status chooses between the
' over-range lookup and a formatted corrected value, and the colour string becomes an integer in
' the returned AlarmDisplay.
Imports belmemex.util
Namespace belmemex.mce
Public Class ResistanceAlarms
    Private _refs As ReferenceObjects

    Private _alertAlarm
    Private _alarmDetection As AlarmDetection

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
        _alertAlarm = _refs.UI.getComponentRef("Alert Alarm")
        _alarmDetection = New AlarmDetection(_refs)
    End Sub

    Public Function GenerateAlarm(data As MceTestDataStore) As AlarmDisplay
        Dim alarmDispStr As String = ""
        ' Starts as "0"; the lookups overwrite it by reference.
        Dim colorStr As String = CStr(0)
        Dim alarmDispColor As Integer
        If data.UserStopTest Then
            alarmDispStr = LookupExceptionString(1, colorStr)
        ElseIf data.LowLimitError Then
            alarmDispStr = LookupExceptionString(5, colorStr)
        Else
            Select Case data.ResDataStatus
                Case 2
                    ' The over-range lookup returns a pair: text first, then the colour string.
                    Dim strRes As Object = _alertAlarm.lookupOverange(data.CorrRes, data.ResDataStatus)
                    alarmDispStr = strRes(0)
                    colorStr = strRes(1)
                Case Else
                    ' Only a run that took all its readings shows the formatted corrected
                    ' resistance, in white.
                    If data.TestsCompleted >= data.MaxTests Then
                        Dim tempRes As Single = data.CorrRes
                        Dim tempLoc As Integer = data.belmemex_mloc_over_id_CorrRes
                        alarmDispStr = ResolutionFormatter.FormatValueForResolution(tempRes, tempLoc, 2, data.TestFreq, 3)
                        colorStr = "255,255,255"
                    Else
                        ' In this case the text stays empty and the colour "0" is kept, so an
                        ' AlarmDisplay with empty text is still returned.
                        Debug.DisplayError(New Exception("Empty case statement branch in ReistanceAlarmLogic:GenerateAlarm"), "Empty case!")
                    End If
            End Select
        End If

        ' Only a lookup that returned Nothing gives no display; a missing colour falls back to
        ' white.
        If alarmDispStr Is Nothing Then Return Nothing
        If colorStr Is Nothing Then colorStr = "255,255,255"
        alarmDispColor = Global.belmemex.util.General.convertRGBStringToInteger(colorStr)
        Return New AlarmDisplay(alarmDispStr, alarmDispColor)
    End Function

    Private Function LookupExceptionString(dataStatus As Integer, Optional ByRef colorStr As String = "") As String
        Try
            Return _alertAlarm.lookupException(dataStatus, colorStr)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return MultiLang.Translate("Error")
        End Try
    End Function

End Class
End Namespace
